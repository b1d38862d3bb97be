' Shows a web browser opened on a fixed exchange-rate export page, with an address combo box that
' navigates when its selection changes or Enter is pressed, and instruction labels chosen by the
' client language code. ContaColonne rewrites a given text file line by line into a fixed
' intermediate file, creates a seven-column table on the temp connection, then loads the
' intermediate file's rows into it by splitting each line at commas. The mbDontNavigateNow flag
' must be raised while the combo box is changed in code, so that its selection handler does not
' start a new navigation.
Option Strict Off
Option Explicit On

Imports ADODB
Friend Class FrmBrowserUn
	Inherits System.Windows.Forms.Form
	Public StartingAddress As String

	''' <summary>
	''' True only while NavigateComplete rewrites the combo box list;
	''' CboAddress_SelectedIndexChanged returns early when it is set.
	''' </summary>
	Private mbDontNavigateNow As Boolean
	Private Sub ContaColonne(ByRef NomeFile As String)
		' il file è sempre lo stesso
		' la riga no
		' la colonna si
		Dim TestoLetto As String
		Dim i As Integer
		Dim j As Integer
		Dim riga As Integer
        On Error Resume Next
        If Dir("C:\coge\cogedati\inforeuro.txt") <> "" Then
            Kill("C:\coge\cogedati\inforeuro.txt")
        End If

        If Dir("C:\coge\cogedati\inforeuro.txt") <> "" Then
            Kill("C:\coge\cogedati\inforeuro.txt")
        End If

        objStreamWriter = New System.IO.StreamWriter("C:\coge\cogedati\inforeuro.txt")

        riga = 1

        objStreamReader = New System.IO.StreamReader(NomeFile)
        TestoLetto = objStreamReader.ReadLine()
        On Error GoTo L0
        ' ReadLine strips the line ending, so appending a line feed gives the last segment a
        ' closing delimiter. For "x,y" the text becomes "x,y" plus a line feed, j is 4, and "x,y"
        ' is written unchanged.
        Do Until IsNothing.IsNt(TestoLetto)
            ' analizzo il testo
            TestoLetto = TestoLetto & vbLf
            j = InStr(1, TestoLetto, vbLf)
            sql = Mid(TestoLetto, 1, j - 1)
            objStreamWriter.WriteLine(sql)
            ' Each further segment between line feeds goes on its own output line until j reaches
            ' the end of the text.
            Do Until j = Len(TestoLetto)
                i = j
                j = InStr(i + 1, TestoLetto, vbLf)
                If IsNothing.IsNt(j) Then
                    j = Len(TestoLetto)
                End If
                ' Equal positions mean there is no text between two delimiters, so nothing is
                ' written.
                If i = j Then
                    ' colonna vuota
                Else
                    sql = Mid(TestoLetto, i, 1) & vbCrLf
                    sql = Mid(TestoLetto, i + 1, j - i - 1)
                    objStreamWriter.WriteLine(sql)
                    riga = riga + 1
                End If
            Loop

            TestoLetto = objStreamReader.ReadLine()

        Loop

        ' Every column is a nullable varchar(255), so values are stored as text with no
        ' conversion.
        sql = " create table InforEuro ("

        sql = sql & vbCrLf & " [Col001] varchar (255) NULL, " & vbCrLf
        sql = sql & vbCrLf & " [Col002] varchar (255) NULL, " & vbCrLf
        sql = sql & vbCrLf & " [Col003] varchar (255) NULL, " & vbCrLf
        sql = sql & vbCrLf & " [Col004] varchar (255) NULL, " & vbCrLf
        sql = sql & vbCrLf & " [Col005] varchar (255) NULL, " & vbCrLf
        sql = sql & vbCrLf & " [Col006] varchar (255) NULL, " & vbCrLf
        sql = sql & vbCrLf & " [Col007] varchar (255) NULL"
        sql = sql & vbCrLf & " )"
        ' Errors are skipped from here on, except when opening the connection or the table, so if
        ' the table already exists the failed create is ignored and the new rows are added to the
        ' existing table.
        On Error Resume Next
        objStreamReader.Close()
        objStreamWriter.Close()
        On Error Resume Next
        cn_temp.Close()
        On Error GoTo 0
        cn_temp.Open(S_C_Temp, "")
        On Error Resume Next
        cn_temp.Execute(sql)

        ' The five reads before the loop discard the first four lines; the fifth line is the first
        ' one loaded as a row.
        objStreamReader = New System.IO.StreamReader("C:\coge\cogedati\inforeuro.txt")
        TestoLetto = objStreamReader.ReadLine()
        TestoLetto = objStreamReader.ReadLine()
        TestoLetto = objStreamReader.ReadLine()
        TestoLetto = objStreamReader.ReadLine()
        TestoLetto = objStreamReader.ReadLine()

        With rrcd1
            On Error GoTo 0
            .Open("inforeuro", cn_temp, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            On Error Resume Next
            Do Until IsNothing.IsNt(TestoLetto)
                .AddNew()
                ' analizzo il testo
                j = InStr(1, TestoLetto, ",")
                .Fields("col001").Value = Mid(TestoLetto, 1, j - 1)
                i = j
                j = InStr(i + 1, TestoLetto, ",")
                .Fields("col002").Value = Mid(TestoLetto, i + 1, j - i - 1)

                i = j
                j = InStr(i + 1, TestoLetto, ",")
                .Fields("col003").Value = Mid(TestoLetto, i + 1, j - i - 1)

                i = j
                j = InStr(i + 1, TestoLetto, ",")
                .Fields("col004").Value = Mid(TestoLetto, i + 1, j - i - 1)

                i = j
                j = InStr(i + 1, TestoLetto, ",")
                .Fields("col005").Value = Mid(TestoLetto, i + 1, j - i - 1)

                i = j
                j = InStr(i + 1, TestoLetto, ",")
                .Fields("col006").Value = Mid(TestoLetto, i + 1, j - i - 1)

                i = j

                j = Len(TestoLetto)
                .Fields("col007").Value = Mid(TestoLetto, i + 1, j - i)

                ' Each line is saved as its own row before the next line is read.
                .Update()


                TestoLetto = objStreamReader.ReadLine()
            Loop

            objStreamReader.Close()
            .Close()
        End With
        cn_temp.Close()
        Exit Sub
' Only reached for errors raised while the handler is active; execution resumes at the statement
' after the one that failed.
L0:
        Resume Next
    End Sub


    ''' <summary>
    ''' After navigating to the start address, the selection handler is called directly, so a second
    ''' navigation to the same combo text is requested.
    ''' </summary>
    Private Sub FrmBrowserUn_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        On Error Resume Next
        StartingAddress = "https://treasury.un.org/operationalrates/OpRatesExport.php"
        CboAddress.Text = Stringa
        Me.BrwWebBrowser.ScriptErrorsSuppressed = True
        If Len(StartingAddress) > 0 Then
            CboAddress.Text = StartingAddress
            CboAddress.Items.Add(CboAddress.Text)

            BrwWebBrowser.Navigate(New System.Uri(StartingAddress))
        End If
        On Error Resume Next
        TraduciFormFrmBrowserUn()

        CboAddress.Refresh()
        CboAddress_SelectedIndexChanged(CboAddress, New System.EventArgs())

    End Sub
    Private Sub BrwWebBrowser_NavigateComplete(ByVal URL As String)


        Me.BrwWebBrowser.ScriptErrorsSuppressed = True
        Dim i As Short
        Dim bIsNew As Boolean
        If CboAddress.Text = BrwWebBrowser.Url.ToString Then
            bIsNew = True
        End If
        ' Setting SelectedIndex below raises SelectedIndexChanged; the flag keeps that event from
        ' navigating again.
        mbDontNavigateNow = True
        If bIsNew Then
            CboAddress.Items.RemoveAt(i)
        End If

        ' The current URL is put first in the list and selected, so the list shows the newest
        ' address at the top.
        CboAddress.Items.Insert(0, BrwWebBrowser.Url.ToString)
        CboAddress.SelectedIndex = 0
        mbDontNavigateNow = False

    End Sub

    Private Sub CboAddress_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CboAddress.SelectedIndexChanged
        Me.BrwWebBrowser.ScriptErrorsSuppressed = True
        If mbDontNavigateNow Then Exit Sub
        BrwWebBrowser.Navigate(New System.Uri(CboAddress.Text))
    End Sub

    Private Sub CboAddress_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles CboAddress.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        On Error Resume Next
        Me.BrwWebBrowser.ScriptErrorsSuppressed = True
        ' Enter (13) navigates to whatever text is in the combo box, reusing the selection
        ' handler.
        If KeyAscii = 13 Then CboAddress_SelectedIndexChanged(CboAddress, New System.EventArgs())
        eventArgs.KeyChar = Chr(KeyAscii)
        ' Only a typed null character is marked handled; other keys reach the combo box unchanged.
        If KeyAscii = 0 Then eventArgs.Handled = True
    End Sub

    Private Sub FrmBrowserUn_FormClosing(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Dim Cancel As Boolean = eventArgs.Cancel
        Dim UnloadMode As System.Windows.Forms.CloseReason = eventArgs.CloseReason
        Me.BrwWebBrowser.ScriptErrorsSuppressed = True
        ' TreatForms.Back_Form runs on every close attempt; Cancel is written back with the value
        ' it arrived with.
        TreatForms.Back_Form()

        eventArgs.Cancel = Cancel
    End Sub

    Private Sub FrmBrowserUn_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Resize
        Me.BrwWebBrowser.ScriptErrorsSuppressed = True
        ' Keeps the browser anchored at its top, with a 50-pixel margin below and a 30-pixel
        ' margin on the right.
        BrwWebBrowser.Height = (Me.Height - BrwWebBrowser.Top) - 50
        BrwWebBrowser.Width = Me.ClientRectangle.Width - 30
    End Sub
    Private Sub TraduciFormFrmBrowserUn()


        On Error Resume Next
        ' An unmatched or missing language code falls through to Case Else, which shows the
        ' English instruction with the Italian address label and its access key.
        Select Case Id_LinguaClient
            Case "EN"
                Label1.Text = "Select: All Operational Rate + All available OR Last 12 Month + XLS and GO"
                lblAddress.Text = " Address"
            Case "ES"
                Label1.Text = "Seleccionar: Todo Tarifa Operacional + Todos los disponibles O Última + XLS 12 Mes y GO"
                lblAddress.Text = "DIRECCIÓN"
            Case "PO"
                Label1.Text = "Selecionar: Todos Taxa Operacional + Todos + XLS 12 meses disponível ou último e GO"
                lblAddress.Text = "Endereço"
            Case "FR"
                Label1.Text = "Sélectionner: Tout Taux opérationnel + Tous les 12 mois + XLS et GO disponibles ou le dernier"
                lblAddress.Text = "Adresse"
            Case Else
                Label1.Text = "Select: All Operational Rate + All available OR Last 12 Month + XLS and GO"
                lblAddress.Text = "&Indirizzo:"
        End Select
    End Sub
End Class
