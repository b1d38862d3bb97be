' This form opens an exchange-rate web page in one of three external browsers, showing the address
' in a text box filled at load, with labels chosen by the client language code. It also holds an
' import routine. The routine copies a text file line by line into an intermediate file and
' creates a seven-column table on the temporary connection. It then reads the intermediate file
' back and stores each comma-separated line as a row. The routine uses the shared objStreamReader,
' objStreamWriter, sql, cn_temp and rrcd1 objects, which it reopens and closes itself.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Friend Class FrmBrowserUic
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Process.Start resolves these executable names without a path, so each button works only
	''' where the system can locate that browser by name.
	''' </summary>
	Dim Edge As String = "msedge.exe"
	Dim Chrome As String = "chrome.exe"
	Dim Firefox As String = "firefox.exe"
	
	Dim StartingAddress As String
	
	Dim mbDontNavigateNow As Boolean
	
	Dim MeseInizio As Integer
	
	Dim AnnoInizio As Integer
	
	
    ''' <summary>
    ''' The routine runs in two passes over the same intermediate file, so the writer must be closed
    ''' before the second pass reopens that file for reading.
    ''' </summary>
    Private Sub ContaColonneNonUtile(ByRef NomeFile As String)
        Dim PosIniz As Integer
        Dim PosProx As Integer
        Dim Contatore As Integer
        On Error Resume Next


        ' The StreamWriter constructor overwrites any earlier intermediate file, so each run
        ' starts from an empty copy.
        objStreamWriter = New System.IO.StreamWriter("C:\coge\cogedati\inforeuro.txt")

        Dim Stringa As String


        Contatore = 1

        objStreamReader = New System.IO.StreamReader(NomeFile)
        Stringa = objStreamReader.ReadLine

        ' An error while splitting jumps to L1, which closes the files and leaves the routine.
        On Error GoTo L1
        Do While Not IsNt(Stringa)
            ' StreamReader.ReadLine already strips line breaks, so for lines it returns, PosIniz
            ' becomes Len+1 and the whole line is written as one record.
            PosIniz = InStr(1, Stringa, Chr(10))
            If PosIniz = 0 Then PosIniz = Len(Stringa) + 1
            sql = Mid(Stringa, 1, PosIniz - 1)
            objStreamWriter.WriteLine(sql)
            ' When a line does contain line feeds, every segment after the first is written as its
            ' own record, taken between the previous and the next line feed.
            Do While PosIniz < Len(Stringa)
                PosProx = PosIniz
                PosIniz = InStr(PosProx + 1, Stringa, Chr(10))
                'su ultimo record e/o ultimo campo
                If IsNt(PosIniz) Then PosIniz = Len(Stringa)
                If PosProx <> PosIniz Then
                    sql = Mid(Stringa, PosProx, 1) & Chr(13) & Chr(10)
                    sql = Mid(Stringa, PosProx + 1, PosIniz - PosProx - 1)
                    objStreamWriter.WriteLine(sql)
                    Contatore = Contatore + 1
                End If
            Loop
            Stringa = objStreamReader.ReadLine
        Loop

        'chiude i files
        On Error Resume Next
        objStreamReader.Close()


        ' All seven columns are nullable varchar(255), so every value is stored as text.
        sql = " create table InforEuro ("
        sql = sql & vbCrLf & " [Col001] varchar (255) NULL, " & vbCrLf
        sql = sql & vbCrLf & " [Col002] varchar (255) NULL, " & vbCrLf
        sql = sql & vbCrLf & " [Col003] varchar (255) NULL, " & vbCrLf
        sql = sql & vbCrLf & " [Col004] varchar (255) NULL, " & vbCrLf
        sql = sql & vbCrLf & " [Col005] varchar (255) NULL, " & vbCrLf
        sql = sql & vbCrLf & " [Col006] varchar (255) NULL, " & vbCrLf
        sql = sql & vbCrLf & " [Col007] varchar (255) NULL" & vbCrLf
        sql = sql & vbCrLf & " )"
        objStreamWriter.Close()

        On Error Resume Next

        ' Under Resume Next, closing an already closed connection is harmless, and a failing
        ' CREATE TABLE (for example when the table already exists) is ignored, so rows are still
        ' appended.
        cn_temp.Close()
        cn_temp.Open(S_C_Temp)

        cn_temp.Execute(sql)

        objStreamReader = New System.IO.StreamReader("C:\coge\cogedati\inforeuro.txt")

        ' The first four lines of the intermediate file are read and discarded, so import starts
        ' at the fifth line.
        Stringa = objStreamReader.ReadLine

        Stringa = objStreamReader.ReadLine

        Stringa = objStreamReader.ReadLine

        Stringa = objStreamReader.ReadLine

        Stringa = objStreamReader.ReadLine
        With rrcd1
            .Open("inforeuro", cn_temp, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            Do While Not IsNt(Stringa)
                .AddNew()
                ' For "A,B,C,D,E,F,G" the commas sit at 2,4,6,8,10,12, giving col001="A" from
                ' Mid(s,1,1), col002="B" from Mid(s,3,1), and so on.
                PosIniz = InStr(1, Stringa, ",")

                ' On a line without enough commas, InStr returns 0, Mid gets a negative length and
                ' raises an error; Resume Next then skips that assignment and the field stays
                ' unset.
                .Fields("col001").Value = Mid(Stringa, 1, PosIniz - 1)

                PosProx = PosIniz
                PosIniz = InStr(PosProx + 1, Stringa, ",")
                .Fields("col002").Value = Mid(Stringa, PosProx + 1, PosIniz - PosProx - 1)

                PosProx = PosIniz
                PosIniz = InStr(PosProx + 1, Stringa, ",")
                .Fields("col003").Value = Mid(Stringa, PosProx + 1, PosIniz - PosProx - 1)

                PosProx = PosIniz
                PosIniz = InStr(PosProx + 1, Stringa, ",")
                .Fields("col004").Value = Mid(Stringa, PosProx + 1, PosIniz - PosProx - 1)

                PosProx = PosIniz
                PosIniz = InStr(PosProx + 1, Stringa, ",")
                .Fields("col005").Value = Mid(Stringa, PosProx + 1, PosIniz - PosProx - 1)

                PosProx = PosIniz
                PosIniz = InStr(PosProx + 1, Stringa, ",")
                .Fields("col006").Value = Mid(Stringa, PosProx + 1, PosIniz - PosProx - 1)

                PosProx = PosIniz
                PosIniz = Len(Stringa)
                ' The last field takes everything after the sixth comma, so for the example above
                ' PosProx=12, PosIniz=13 and col007 is "G".
                .Fields("col007").Value = Mid(Stringa, PosProx + 1, PosIniz - PosProx)
                .Update()
                Stringa = objStreamReader.ReadLine
            Loop

            'chiude i files
            On Error Resume Next
            objStreamReader.Close()
            .Close()
        End With

        cn_temp.Close()

        Exit Sub


        objStreamReader = New System.IO.StreamReader("C:\coge\cogedati\inforeuro.txt")
        Stringa = objStreamReader.ReadLine

        'chiude i files
        On Error Resume Next
        objStreamReader.Close()

' Only errors raised before the handler is reset to Resume Next after the first pass land here;
' the label then closes both streams.
L1:
        objStreamReader.Close()
        objStreamWriter.Close()
        Exit Sub


    End Sub

    ''' <summary>
    ''' Labels are translated first, then the text box gets the address the browser buttons will
    ''' open.
    ''' </summary>
    Private Sub FrmBrowserUic_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        On Error Resume Next


        Call TraduciFormFrmBrowserUic()


        StartingAddress = "https://tassidicambio.bancaditalia.it/terzevalute-wf-ui-web/averageRates"
        TextBox1.Text = "https://tassidicambio.bancaditalia.it/terzevalute-wf-ui-web/averageRates"

    End Sub
	
    Private Sub FrmBrowserUic_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        On Error Resume Next

        Call Back_Form()
    End Sub
	
	Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
		
		On Error Resume Next
		
		' Errors from Process.Start, such as a missing browser, are swallowed by Resume Next, so
		' the click then does nothing visible.
		System.Diagnostics.Process.Start(Edge, TextBox1.Text)
	End Sub
	
	Private Sub Command35_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Command35.Click
		' Unlike the other handlers, this one has no error trap, so any error from Back_Form
		' propagates.
		Call Back_Form()
	End Sub
	
	Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
		
		On Error Resume Next
		
		System.Diagnostics.Process.Start(Chrome, TextBox1.Text)
	End Sub
	
	Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
		
		On Error Resume Next
		
		System.Diagnostics.Process.Start(Firefox, TextBox1.Text)
		
	End Sub
    Private Sub TraduciFormFrmBrowserUic()

        On Error Resume Next

        ' Any code other than the four listed, including an empty one, falls to the Italian
        ' address label.
        Select Case Id_LinguaClient

            Case "EN"


                Label25.Text = "Banca d'Italia - Download"

                lblAddress.Text = "Address"


                'SPAGNOLO
            Case "ES"

                Label25.Text = "Banca d'Italia - Descargar"

                lblAddress.Text = "DIRECCIÓN"

            Case "PO"

                Label25.Text = "Banca d'Italia - Baixar"

                lblAddress.Text = "Endereço"


            Case "FR"

                Label25.Text = "Banca d'Italia - Télécharger"

                lblAddress.Text = "Adresse"

            Case Else
                Label25.Text = "Banca d'Italia - Download"

                lblAddress.Text = "Indirizzo:"
        End Select

    End Sub
End Class
