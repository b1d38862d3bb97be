' Sets up the form where the user picks a VAT period and year, and shows the periodic VAT summary
' in a grid. On Load the captions are translated, Ridimensiona fills DataGrid1 from IvaMensile,
' and the settlement type in ivasezionale decides whether Label2 reads as month or quarter.
' Entering Mese proposes the period after the last date stored in contatorepd. ElaboraDate turns
' Anno and Mese into the DataIn–Datafin range for that settlement type. The form shares variables
' such as Liquidazione, DataIn, Datafin, rrcd0 and cn with other code, and each method reads or
' sets them in place.
Option Strict Off
Option Explicit On

Imports ADODB
Imports System.Data.SqlClient
Imports System.Windows.Forms
Partial Friend Class I_IvaPreparaStampe
    Inherits System.Windows.Forms.Form

#Region "Windows Form Designer generated code "
	Public WithEvents Label2 As System.Windows.Forms.Label
	Public WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents Frame5 As System.Windows.Forms.GroupBox
	Public WithEvents Command9 As System.Windows.Forms.Button
	Public WithEvents Frame3 As System.Windows.Forms.GroupBox
	Public WithEvents Command7 As System.Windows.Forms.Button
	Public WithEvents Frame4 As System.Windows.Forms.GroupBox
	Public WithEvents Frame2 As System.Windows.Forms.GroupBox
	Public WithEvents DataGrid1 As System.Windows.Forms.DataGridView
	Public WithEvents Elenco As System.Data.DataTable
    Public WithEvents Label21 As Label
#End Region

	''' <summary>
	''' Holds the last date that Mese_Enter read from contatorepd.IdDataRiepilogativo. As a form
	''' field, it keeps its earlier value when that column is empty on a later entry.
	''' </summary>
	Dim Data_definitiva As Date
    Dim Command01 As SqlCommand
    ''' <summary>
    ''' Keeps the SQL text of the grid query after the command that ran it is disposed.
    ''' </summary>
    Dim StringaExportDataGrid1 As String
	
	
	
	''' <summary>
	''' Turns Anno and Mese into the DataIn–Datafin range. Day 0 in DateSerial is the last day of
	''' the month before, so month 2 gives DateSerial(Anno, 3, 0), the last day of February in leap
	''' years too. Month 12 gives DateSerial(Anno, 13, 0), which rolls to December 31. With Option
	''' Strict Off, the Mese text is turned into a number before one is added. An empty Mese takes
	''' the whole year.
	''' </summary>
	Private Sub ElaboraDate()
		
		Call Close_rrcd()
		
        If Not IsNt(Me.Mese.Text) Then
            ' Reads the settlement type again, so a change made after Load is used here; 1 means
            ' monthly.
            Liquidazione = F_Liquidazione()
            If Liquidazione = 1 Then 'mensile
                DataIn = DateSerial(Me.Anno.Text, Me.Mese.Text, 1)
                Datafin = DateSerial(Me.Anno.Text, Me.Mese.Text + 1, 0)
            Else 'trimestrale
                ' In quarterly mode Mese holds the quarter number, and any value other than 2, 3
                ' or 4 falls to the first quarter.
                Select Case Me.Mese.Text
                    Case 2 'trimestre 2
                        DataIn = DateSerial(Me.Anno.Text, 4, 1)
                        Datafin = DateSerial(Me.Anno.Text, 7, 0)
                    Case 3 'trimestre 3
                        DataIn = DateSerial(Me.Anno.Text, 7, 1)
                        Datafin = DateSerial(Me.Anno.Text, 10, 0)
                    Case 4 'trimestre 4
                        DataIn = DateSerial(Me.Anno.Text, 10, 1)
                        Datafin = DateSerial(Me.Anno.Text, 12, 31)
                    Case Else 'trimestre 1
                        DataIn = DateSerial(Me.Anno.Text, 1, 1)
                        Datafin = DateSerial(Me.Anno.Text, 4, 0)
                End Select
            End If
        Else 'Liquidazione annuale
            DataIn = DateSerial(Me.Anno.Text, 1, 1)
            Datafin = DateSerial(Me.Anno.Text, 12, 31)
        End If
		
		Exit Sub
ERR_ElaboraDate: 
		MsgBox(Err.Description, MsgBoxStyle.OkOnly)
		Resume Next
	End Sub
	
	Private Sub I_IvaPreparaStampe_Load(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles MyBase.Load
		
		' Translation runs first. The query below then sets Label2 with the Italian
		' "Mese"/"Trim." text; for a monthly settlement the translation is applied again for the
		' other languages, while "Trim.", which has no translation, stays.
		Call TraduciFormI_IvaPreparaStampe()
		
		
		On Error Resume Next
		On Error Resume Next
		Call Ridimensiona()
		
		' Only the ivasezionale row with id 1 sets the settlement type. If that row is missing,
		' the form falls back to monthly.
		TblInput = "select Liquidazione from ivasezionale where id = 1"
		rrcd0.Open(TblInput, cn, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
		If Not rrcd0.EOF Then
			Liquidazione = rrcd0.Fields("Liquidazione").Value
            If Liquidazione = 1 Then 'mensile
                Me.Label2.Text = "Mese"
            Else 'trimestrale
                Me.Label2.Text = "Trim."
            End If
        Else
            Liquidazione = 1 'Mensile
            Me.Label2.Text = "Mese"
        End If

        Call Close_rrcd()

        Select Case Id_LinguaClient
            Case "EN", "ES", "PO", "FR"
                If Liquidazione = 1 Then Call TraduciFormI_IvaPreparaStampe()
        End Select

	End Sub
	
	''' <summary>
	''' Loads all of IvaMensile into Elenco and binds it through a BindingSource, replacing each
	''' header cell with an auto-filter header cell. The settings below find columns by position, so
	''' they follow the order of the SELECT list, from 0 IdData to 6 DataPagamento. Reordering that
	''' list shifts every width, caption and format.
	''' </summary>
	Private Sub Ridimensiona()
		
        On Error Resume Next

        Call Apri_Cs()

        Elenco = New DataTable
        Command01 = cs.CreateCommand

        Command01.CommandText = "select  IdData, Descrizione, Debito, Credito, SaldoCredito, Versamento, DataPagamento from IvaMensile ORDER BY IdData"
        StringaExportDataGrid1 = Command01.CommandText
        Elenco.Clear()
        Elenco.Load(Command01.ExecuteReader)
        Command01.Dispose()

        DataGrid1.InitializeLifetimeService()
        Dim bs As New BindingSource(Elenco, Nothing)
        DataGrid1.ReadOnly = False
        Me.DataGrid1.DataSource = bs
        If DataGrid1.DataSource IsNot Nothing Then

            For Each dc As System.Windows.Forms.DataGridViewColumn In Me.DataGrid1.Columns
                dc.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(dc.HeaderCell)
                dc.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2, GraphicsUnit.Pixel)
            Next
        End If
        Me.DataGrid1.RowTemplate.Height = 19

        'Chiudo la connessione
        Call Cs_close(cs, Command01)

        ' The grid is editable only while it is bound. After that the grid and each column are
        ' locked, so the table cannot be changed from this form.
        Me.DataGrid1.ReadOnly = True

        On Error Resume Next
        ' With Resume Next in force, a result with fewer columns skips the settings for indexes
        ' that do not exist and keeps going.
        For i = 0 To (DataGrid1.Columns.Count - 1)
            DataGrid1.Columns(i).ReadOnly = True
        Next
        DataGrid1.Columns(0).Width = 80
        DataGrid1.Columns(1).Width = 280
        DataGrid1.Columns(1).HeaderText = "Descrizione   "
        DataGrid1.Columns(2).Width = 95
        DataGrid1.Columns(3).Width = 95
        DataGrid1.Columns(4).Width = 95
        DataGrid1.Columns(4).HeaderText = "Saldo " & vbCrLf & "Credito"
        DataGrid1.Columns(5).Width = 95
        DataGrid1.Columns(5).HeaderText = "Versamento"
        DataGrid1.Columns(6).Width = 80
        DataGrid1.Columns(6).HeaderText = "Data" & vbCrLf & "Vers."

        ' Amount columns 2 to 5 show thousands separators and two decimals. For example, 1234.5
        ' shows as 1,234.50 under an English culture.
        DataGrid1.Columns(2).DefaultCellStyle.Format = "#,##0.00"
        DataGrid1.Columns(3).DefaultCellStyle.Format = "#,##0.00"
        DataGrid1.Columns(4).DefaultCellStyle.Format = "#,##0.00"
        DataGrid1.Columns(5).DefaultCellStyle.Format = "#,##0.00"
        DataGrid1.Columns(2).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        DataGrid1.Columns(3).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        DataGrid1.Columns(4).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        DataGrid1.Columns(5).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

        Call TraduciFormDataGrid_I_IvaPreparaStampe()

    End Sub
    ''' <summary>
    ''' When Mese gets focus, proposes the period after the last date in contatorepd, then selects
    ''' the whole text so that typing replaces it.
    ''' </summary>
    Private Sub Mese_Enter(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles Mese.Enter
        TblInput = " select * from contatorepd"
        rrcd0.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If Not rrcd0.EOF Then
            rrcd0.MoveFirst()
            If Not IsNt(rrcd0.Fields("IdDataRiepilogativo").Value) Then
                Data_definitiva = CDate(FormatDateTime(rrcd0.Fields("IdDataRiepilogativo").Value, DateFormat.ShortDate))
            End If

            If Not IsNt(Data_definitiva) Then
                ' Here quarterly is coded 3. In ivasezionale, monthly is coded 1. An empty value
                ' (the counter row that the first posting makes has none) is monthly.
                If Not IsNt(rrcd0.Fields("Liquidazione").Value) AndAlso rrcd0.Fields("Liquidazione").Value = 3 Then 'Trimestrale
                    ' Month M+3, divided by 3, plus 1 gives a month whose day 0 falls in the next
                    ' quarter's number. M=3 gives DateSerial(Y, 3, 0), a February date, so quarter
                    ' 2. M=6 gives month 3 and M=9 gives month 4. M=12 gives DateSerial(Y, 6, 0),
                    ' month 5, which becomes quarter 1 of Y+1. The year does not roll over here,
                    ' so it has to be raised by hand.
                    Mese_Adesso = DateSerial(Year(Data_definitiva), (Month(Data_definitiva) + 3) / 3 + 1, 0)
                    Me.Anno.Text = Year(Mese_Adesso)
                    Me.Mese.Text = Month(Mese_Adesso)
                    If Me.Mese.Text = 5 Then
                        Me.Mese.Text = 1
                        Me.Anno.Text = Me.Anno.Text + 1
                    End If
                Else 'Mensile
                    ' Day 0 of month M+2 is the last day of month M+1. For M=12, DateSerial(Y, 14,
                    ' 0) already lands on January 31 of Y+1, so Anno picks up the new year
                    ' directly.
                    Mese_Adesso = DateSerial(Year(Data_definitiva), Month(Data_definitiva) + 2, 0)
                    Me.Anno.Text = Year(Mese_Adesso)
                    Me.Mese.Text = Month(Mese_Adesso)
                    If Me.Mese.Text = 13 Then
                        Me.Mese.Text = 1
                        Me.Anno.Text = Me.Anno.Text + 1
                    End If
                End If
            End If
        End If


        rrcd0.Close()

        If Not IsNt(Me.Mese.Text) Then
        End If
        With Mese
            .Select(0, Len(.Text))
        End With
    End Sub
	
    Private Sub Mese_KeyPress(ByVal eventSender As Object, ByVal eventArgs As KeyPressEventArgs) Handles Mese.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        ' Enter (13) or Tab (9) moves to Anno. Marking the key handled stops the character from
        ' reaching the text box.
        If KeyAscii = 13 Or KeyAscii = 9 Then

            eventArgs.Handled = True
            Anno.Focus()
        End If
    End Sub
	
    Private Sub DataGrid1_KeyUp(ByVal eventSender As Object, ByVal eventArgs As KeyEventArgs) Handles DataGrid1.KeyUp
        On Error Resume Next
        If DataGrid1 Is Nothing Then Exit Sub

        ' F12 restores the 19-pixel row height set in Ridimensiona, both on the template for new
        ' rows and on each existing row.
        If eventArgs.KeyCode = System.Windows.Forms.Keys.F12 Then
            Me.DataGrid1.RowTemplate.Height = 19
            For Each r As DataGridViewRow In Me.DataGrid1.Rows
                r.Height = 19
            Next
        Else

        End If
    End Sub
    Private Sub Command3_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Command3.Click
        Me.Close()
    End Sub
	
	
    ''' <summary>
    ''' Sets the captions for EN, ES, PO and FR. Any other code, including an empty one, gets the
    ''' Italian text. Label2 always gets the month caption in every branch.
    ''' </summary>
    Private Sub TraduciFormI_IvaPreparaStampe()

        On Error Resume Next

		'FORM I_IvaPreparaStampe
		Select Case Id_LinguaClient
			
			Case "EN" 'Inglese
				Me.Command6.Text = "Periodic settlement"
				Me.Command7.Text = "Yearly report in €"
				Me.Command9.Text = "Periodic settlement"
				Me.Frame2.Text = "Periodic VAT payment"
				Me.Frame3.Text = "Final prints"
				Me.Frame4.Text = "Not definitive prints"
				Me.Frame5.Text = "Print period"
				
				Me.Label1.Text = "Year"
				Me.Label2.Text = "Month"
                Me.Label21.Text = "Prints VAT"
				
			Case "ES" 'Spagnolo
				Me.Command6.Text = "Pago periódico"
				Me.Command7.Text = "Relatório anual em €"
				Me.Command9.Text = "Pago periódico"
				Me.Frame2.Text = "Pago periódico del IVA"
				Me.Frame3.Text = "Impresiones finales"
				Me.Frame4.Text = "Impresiones no definitivas"
				Me.Frame5.Text = "Período Imprimir"
				
				Me.Label1.Text = "Año"
				Me.Label2.Text = "Mes"
                Me.Label21.Text = "Imprime Iva"
				
			Case "PO" 'Portoghese
				Me.Command6.Text = "Pagamento periódico"
				Me.Command7.Text = "Informe anual en €"
				Me.Command9.Text = "Pagamento periódico"
				Me.Frame2.Text = "Pagamento periódico de IVA"
				Me.Frame3.Text = "Impressões finais"
				Me.Frame4.Text = "Impressões não definitivas"
				Me.Frame5.Text = "Período de Impressão"
				
				Me.Label1.Text = "Ano"
				Me.Label2.Text = "Mês"
                Me.Label21.Text = "Prints Iva"
				
			Case "FR" 'Francese
				Me.Command6.Text = "Paiement périodique"
				Me.Command7.Text = "Rapport annuel en €"
				Me.Command9.Text = "Paiement périodique"
				Me.Frame2.Text = "Paiement périodique de la TVA"
				Me.Frame3.Text = "Impressions finales"
				Me.Frame4.Text = "Impressions non définitives"
				Me.Frame5.Text = "Période Imprimer"
				
				Me.Label1.Text = "Année"
				Me.Label2.Text = "Mois"
                Me.Label21.Text = "Affiches Iva"
				
			Case Else 'Italiano
				
				
				Me.Command6.Text = "Liquidazione periodica in €"
				Me.Command7.Text = "Liquidazione annuale in €"
				Me.Command9.Text = "Liquidazione periodica in €"
				
				Me.Frame2.Text = "Liquidazione Periodica Iva"
				Me.Frame3.Text = "Stampe definitive"
				Me.Frame4.Text = "Stampe non definitive"
				Me.Frame5.Text = "Periodo Stampa"
				
				Me.Label1.Text = "Anno"
				Me.Label2.Text = "Mese"
                Me.Label21.Text = "Stampe Iva"
				
		End Select
		
		
	End Sub
End Class
