' Edits the single head-office record from a list of branches. On load, the state combo is filled
' and the grid is bound to every branch that has a matching state. Double-clicking a row copies
' that branch's fields into the text boxes and stores its id in C_Sede and its state in C_Stato.
' The save button writes the boxes into the sedecentrale row with idsede 1. Because C_Sede starts
' at 0, saving does nothing until a branch has been picked.
Option Strict Off
Option Explicit On

Imports ADODB
Imports System.Data.SqlClient

Friend Class CaricaSedeCentrale
	Inherits System.Windows.Forms.Form
	Dim C_Sede As Double
	Dim C_Stato As Double

	Dim StringaCs As String
	Dim Command01 As SqlCommand = cs.CreateCommand
		
	Dim PosDgv1 As Integer
	Dim PosStart1 As Integer
	
	
	Dim StringaExportDataGrid1 As String
	
	Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
		Dim rrcdx As New ADODB.Recordset
		
		' C_Sede is set only by a grid double-click, so before one it is 0 and the handler leaves
		' without saving.
		If IsNumeric(C_Sede) = False Or C_Sede = 0 Then Exit Sub
		
		TblInput = "Select * from  sedecentrale where idsede=1"
		rrcd1.Open(TblInput, S_C_sql, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
		
		' If no row with idsede 1 exists, a new one is added; otherwise the first one found is
		' overwritten.
		If rrcd1.EOF Then
			rrcd1.AddNew()
		Else
			rrcd1.MoveFirst()
		End If
		
		rrcd1.Fields("idsede").Value = 1
		rrcd1.Fields("città").Value = città.Text
		rrcd1.Fields("Indirizzo").Value = Indirizzo.Text
		rrcd1.Fields("StatoOProvincia").Value = StatoOProvincia.Text
		rrcd1.Fields("CAP").Value = CAP.Text
		' The saved state id is C_Stato, taken from the picked branch, not the text shown in
		' DCStato.
		rrcd1.Fields("IdStato").Value = C_Stato
		rrcd1.Fields("TelefonoUfficio").Value = TelefonoUfficio.Text
		rrcd1.Fields("NumeroFax").Value = NumeroFax.Text
		rrcd1.Fields("IndirizzoPostaElettronica").Value = IndirizzoPostaElettronica.Text
		rrcd1.Fields("Note").Value = Note.Text
		
		rrcd1.Update()
		
		rrcd1.Close()
		
		Close_rrcd()
		
		Me.Close()
	End Sub
	
	Private Sub Command7_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command7.Click
		Me.Close()
	End Sub
	
	Private Sub DataGrid1_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataGrid1.DoubleClick
		Dim rrcd As New ADODB.Recordset
		Dim rrcd1 As New ADODB.Recordset
		Dim C%
		
		
        If IsNt(DataGrid1.Rows.Count) Then Exit Sub
		
        ' With errors resumed, a missing current row leaves PosDgv1 at 0 and C% at 0, so the query
        ' below finds IdSede 0.
        On Error Resume Next
        PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
        PosDgv1 = 0
        PosDgv1 = DataGrid1.CurrentRow.Index

        ' Cell 0 is the hidden IdSede column of the grid query.
        C% = DataGrid1.Rows.Item(DataGrid1.CurrentRow.Index).Cells(0).Value
		
        On Error Resume Next
        TblInput = "Select * from ElencoSedi where IdSede = "
        TblInput = TblInput & CStr(C%)
        rrcd.Open(TblInput, S_C_sql, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
		
		If rrcd.EOF Then
			
		Else
			rrcd.MoveFirst()
			
			' Under On Error Resume Next, a failing assignment such as a Null field is skipped,
			' and that box keeps its previous text.
			C_Sede = C% 'IdSede
			città.Text = rrcd.Fields("città").Value
			Indirizzo.Text = rrcd.Fields("Indirizzo").Value
			CAP.Text = rrcd.Fields("CAP").Value
			TelefonoUfficio.Text = rrcd.Fields("TelefonoUfficio").Value
			NumeroFax.Text = rrcd.Fields("NumeroFax").Value
			IndirizzoPostaElettronica.Text = rrcd.Fields("IndirizzoPostaElettronica").Value
			Note.Text = rrcd.Fields("Note").Value
			C_Stato = rrcd.Fields("IdStato").Value
			StatoOProvincia.Text = rrcd.Fields("StatoOProvincia").Value
			rrcd.Close()
			
			
			'********* carica stato
			TblInput = "Select * from stati where IdStato = "
			' The state name is looked up by the branch's IdStato; when there is no match, the
			' combo shows "Seleziona".
			TblInput = TblInput & CStr(C_Stato)
            rrcd.Open(TblInput, S_C_sql, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
			If rrcd.EOF = False Then
				DCStato.Text = rrcd.Fields("DescStato").Value
			Else
				DCStato.Text = "Seleziona"
			End If
			
			
		End If
		'***************
		
		rrcd.Close()
		
	End Sub
	
	Private Sub caricasedecentrale_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		
		Me.Text = "Prireno - Gestionale Esempio"
		
		C_Stato = 0
		CaricaCBStati(DCStato)
		DCStato.Text = CaricaValore("Stati", "Descstato", "idstato", C_Stato)
		
		Call ridimensiona()
		
	End Sub
	
	Private Sub ridimensiona()
		
        On Error Resume Next
        Apri_Cs()
        Command01 = cs.CreateCommand
        ' The inner join drops branches whose IdStato has no row in Stati. The column order is 0
        ' IdSede, 1 Città, 2 Indirizzo, 3 StatoOProvincia, 4 and 5 the two IdStato, 6 DescStato.
        Command01.CommandText = "SELECT E.IdSede, E.Città, E.Indirizzo, E.StatoOProvincia, E.IdStato, S.IdStato, S.DescStato FROM ElencoSedi AS E INNER JOIN Stati AS S ON E.IdStato = S.IdStato order by e.idsede"

		StringaExportDataGrid1 = Command01.CommandText
		elenco.Clear()
		elenco.Load(Command01.ExecuteReader())
		' Command01 is disposed here; each load makes a new one on the cs it opens.
		Command01.Dispose()
		
		
		DataGrid1.InitializeLifetimeService()
		DataGrid1.ReadOnly = False
		DataGrid1.DataSource = elenco
		
		DataGrid1.Refresh()
		DataGrid1.ReadOnly = True
		
        On Error Resume Next
        For i = 0 To (DataGrid1.Columns.Count - 1)
            DataGrid1.Columns(i).ReadOnly = True
        Next i

		
		' The hidden indices depend on that SELECT order. Column 0 stays in the grid so the
		' double-click handler can still read IdSede.
		DataGrid1.Columns(0).Visible = False
		

        DataGrid1.Columns(4).Visible = False
        DataGrid1.Columns(5).Visible = False

        ' DescStato, at index 6, is the only visible state column.
        DataGrid1.Columns(6).HeaderText = "Stato"
		
	End Sub
	
	Private Sub caricasedecentrale_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
		Back_Form()
	End Sub
End Class
