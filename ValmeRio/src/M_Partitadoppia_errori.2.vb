' Shows one double-entry transaction, meaning all PartitaDoppia rows that share a transaction
' number and office, so it can be corrected: header controls are filled from the first row and the
' grid holds every row. Load saves the shared ScadenziarioYN value and forces it to 1, and
' FormClosed puts it back, so the two handlers must stay paired. Clicking a grid cell opens
' editing only on the listed columns, while a Spunta tick is saved at once. Before an edit starts,
' CellBeginEdit stores the scroll position, the current row and the cell's old value in shared
' variables.
Option Strict Off
Option Explicit On
Partial Friend Class M_Partitadoppia_errori
    Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
    Public WithEvents Check1 As CheckBox
    Public WithEvents Description As TextBox
    Public WithEvents Ref_Nr As TextBox
    Public WithEvents Check3 As CheckBox
    Public WithEvents Button5 As Button
    Public WithEvents DataCombo2 As ComboBox
    Public WithEvents DataFattura As TextBox
    Public WithEvents sede As TextBox
    Public WithEvents Data_report As TextBox
    Public WithEvents Nrmov As TextBox
    Public WithEvents NrRes As TextBox
    Public WithEvents Label30 As Label
    Public WithEvents ComboSede As ComboBox
    Public WithEvents ComboSedeAmm As ComboBox
    Public WithEvents DcProgetto As ComboBox
    Public WithEvents Label26 As Label
    Public WithEvents Label21 As Label
    Public WithEvents NrPr As TextBox
    Public WithEvents Label31 As Label
    Public WithEvents Quantita As TextBox
    Public WithEvents Label33 As Label
#End Region
    Private Sub MPartitadoppia_errori_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        On Error Resume Next
        Close_rrcd()
        ' These two calls take N_transizione as an argument, so they must run before it is set to
        ' zero below.
        P_AggiornaLoco(N_transizione, Sede_Passaggio)
        P_AggiornaNrPr(N_transizione, Sede_Passaggio)
        N_transizione = 0
        ' Puts back the value that Load saved in ScadenziarioTemp before forcing it to 1.
        ScadenziarioYN = ScadenziarioTemp
        N_Badge = ""
        Scegli_Badge.Close()
        Back_Form()

    End Sub
    Private Sub MPartitadoppia_errori_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        Label21.Text = "Correzione Prima Nota"
        ' In a single-line If, every statement joined by a colon depends on the condition, so all
        ' four controls are hidden only when V_vellalor is set.
        If V_vellalor Then NrRes.Visible = False : Label30.Visible = False : Quantita.Visible = False : Label33.Visible = False

        TraduciFormM_partitadoppia_errori()
        ScadenziarioTemp = ScadenziarioYN
        ScadenziarioYN = 1
        Modifica_progettorendiconto = False
        Nrmov.Text = N_transizione
        C_Sede = Sede_Passaggio
        On Error Resume Next
        If UsaSedeAmm() Then
            ComboSedeAmm.Visible = True
            Label26.Visible = True
        Else
            ComboSedeAmm.Visible = False
            Label26.Visible = False
        End If
        Chiudi = False
        On Error Resume Next

        ' Each list is filled from a query, and the third and fourth arguments name columns of
        ' that query.
        CaricaCB(ComboSede, "Select * from elencosedi order by città", "Città", "idsede")
        CaricaCB(ComboSedeAmm, "Select * from elencosedi order by città", "Città", "idsede")
        CaricaCB(DataCombo2, "SELECT  IdContatto, NomeSocietà + ' ' + Badge as nomesocietà From contatti ORDER BY NomeSocietà  + ' ' + Badge", "nomesocietà", "idcontatto")
        CaricaCB(DcProgetto, "SELECT ID,TitoloBreve, Description, Type, Number From progetti where chiuso=0 or chiuso is null   ORDER BY Titolobreve", "TitoloBreve", "id")

        Correzione = False
        Ridimensiona()

        Carica_Valuta()

        On Error Resume Next

        sql = "SELECT * FROM PartitaDoppia WHERE NumeroTransazione = "
        sql = sql & N_transizione
        sql = sql & vbCrLf & " and idsede = "
        sql = sql & Sede_Passaggio
        Dim cmd As New ADODB.Recordset

        ' Only the Open call is covered by the errore handler; its Resume Next carries on at the
        ' line after Open.
        On Error GoTo errore
        cmd.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        On Error Resume Next
        ' With no rows for this number and office, Correzione is set to True and the header
        ' controls stay as they were.
        If cmd.EOF Then
            cmd.Close()
            Correzione = True
        Else
            ' These are zeroed first so that a field read that fails under Resume Next leaves zero
            ' rather than a value kept from an earlier transaction.
            C_ProgettoRendiconto = 0
            C_Valuta = 0
            C_SedeComp = 0
            C_SedeAmm = 0

            ' Header values come from the first row only.
            C_ProgettoRendiconto = cmd("idprogettorendiconto").Value
            C_SedeComp = cmd("idsedecompetenza").Value
            C_SedeAmm = cmd("idsedeamm").Value
            Data.Text = cmd("dataTransazione").Value
            Data_report.Text = cmd("DataReport").Value
            DataFattura.Text = cmd("DataFattura").Value
            Check3.CheckState = System.Windows.Forms.CheckState.Unchecked
            ' Any non-null Definito ticks Check3, whatever its value.
            If Not IsNt(cmd("definito").Value) Then Check3.CheckState = System.Windows.Forms.CheckState.Checked
            C_Valuta = cmd("IdValuta").Value
            If Not IsNt(C_SedeComp) Then ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeComp)
            ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
            sede.Text = CaricaValore("elencosedi", "città", "idsede", Sede_Passaggio)
            DcProgetto.Text = CaricaValore("progetti", "titolobreve", "id", C_ProgettoRendiconto)

            ' Every row is scanned. If any one has Definito set, for example one row out of three,
            ' Correzione becomes True.
            While Not cmd.EOF
                If Not IsNt(cmd("Definito").Value) Then Correzione = True
                cmd.MoveNext()
            End While
            cmd.Close()
        End If


        Nrmov.Text = N_transizione
        Variabile_passaggio = C_Sede
        On Error Resume Next

        NrPr.Text = F_NrPr(N_transizione, Sede_Passaggio)

        Calcola_balance()


        CaricaDcBItem()
        Azzera()

        On Error Resume Next
        ' When no row was found, C_ProgettoRendiconto stays 0, so the office list stays enabled.
        If C_ProgettoRendiconto > 10000001 Then
            ComboSede.Enabled = 0
        End If
        Exit Sub
' Shows the message, then resumes after the failed Open. Because cmd is not open, the reads that
' follow fail quietly under Resume Next.
errore:
        MsgBox(Err.Description)
        Resume Next
    End Sub
    Private Sub MPartitadoppia_errori_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        ' The flag is cleared before reloading, so the contact list is reloaded once each time
        ' Ripeti1 is set.
        If Ripeti1 Then
            Ripeti1 = 0
            CaricaCB(DataCombo2, "SELECT  IdContatto, NomeSocietà + ' ' + Badge as nomesocietà From contatti ORDER BY NomeSocietà + ' ' + Badge", "nomesocietà", "idcontatto")
        End If
    End Sub
    Private Sub MPartitadoppia_errori_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Resize
        On Error Resume Next
        ' For example, a form 800 wide gives a grid 760 wide, and the height fills the form below
        ' the grid's top, less 50.
        DataGrid2.Width = Me.Width - 40
        DataGrid2.Height = Me.Height - DataGrid2.Top - 50
        Label21.Width = Me.Width
        ' Only X, Y and Width are applied, so the height argument of 0 is ignored.
        Call Label21.SetBounds(0, 0, Me.Width, 0, Windows.Forms.BoundsSpecified.X Or Windows.Forms.BoundsSpecified.Y Or Windows.Forms.BoundsSpecified.Width)

    End Sub
    Private Sub DataGrid2_CellMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles DataGrid2.CellMouseClick
        On Error Resume Next
        If DataGrid2 Is Nothing Then Exit Sub
        If IsNt(DataGrid2.Rows.Count) Then Exit Sub
        ' Names are compared exactly, so "idContatto " and "Badge " match only columns whose names
        ' end in a space. A "budgetitem" click does nothing and leaves by End Select.
        Select Case DataGrid2.Columns(e.ColumnIndex).Name

            Case "budgetitem"
            Case "NomeConto"
                Exit Sub
            Case "idContatto "
                Exit Sub
            Case "idsedecompetenza"
                Exit Sub
            Case "idconto", "IdValuta", "idprogetto", "idProgettoRendiconto"

                Exit Sub
            Case "Idprogettoadmin", "Badge "

                Exit Sub
            Case "Description"

                ' BeginEdit(True) selects the cell's whole text as editing starts.
                DataGrid2.BeginEdit(True)
            Case "Ref_Nr"
                DataGrid2.BeginEdit(True)
            Case "ImportoDepositi"
                DataGrid2.BeginEdit(True)
            Case "ImportoPrelievi"
                DataGrid2.BeginEdit(True)
            Case "euroDepositi"
                DataGrid2.BeginEdit(True)
            Case "euroPrelievi"
                DataGrid2.BeginEdit(True)
            Case "DataReport"
                DataGrid2.BeginEdit(True)
            Case "numerofatturaacquisto"
                DataGrid2.BeginEdit(True)
            Case "datafattura"
                DataGrid2.BeginEdit(True)
            Case "NrRes", "NrPr", "Quantita"
                DataGrid2.BeginEdit(True)
            ' A tick is written to the database at once, with no separate save. The row is the
            ' one that was clicked.
            Case "Spunta"
                Dim kz As Integer
                ' kz comes from the clicked column's check cell and is written as the new Spunta
                ' value.
                kz = ControllaCheckCell(DataGrid2, e.ColumnIndex)
                sql = "update PartitaDoppia set Spunta= " & kz
                sql = sql & vbCrLf & " where  idTransazione=" & DataGrid2.Rows(e.RowIndex).Cells("idTransazione").Value
                Err.Clear()
                cn.Execute(sql)
                ' On a database error, it shows the message, calls Ridimensiona and returns
                ' without changing Check1.
                If Err.Number <> 0 Then MsgBox(Err.Description) : Ridimensiona() : Exit Sub
                Check1.CheckState = System.Windows.Forms.CheckState.Unchecked
                ' Any nonzero kz ticks Check1.
                If kz Then Check1.CheckState = System.Windows.Forms.CheckState.Checked
                On Error Resume Next
                Ridimensiona()

            Case Else
                Exit Sub
        End Select
    End Sub
    Private Sub DataGrid2_CellBeginEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellCancelEventArgs) Handles DataGrid2.CellBeginEdit
        ' Both positions are saved in shared variables before the edit, for use once it ends.
        PosStart1 = DataGrid2.FirstDisplayedScrollingRowIndex
        PosDgv1 = 0
        PosDgv1 = DataGrid2.CurrentRow.Index
        PosStart1 = DataGrid2.FirstDisplayedScrollingRowIndex
        PosDgv1 = DataGrid2.CurrentRow.Index
        ' A row with no idTransazione returns early, so SalvaValore keeps the value from the
        ' previous edit.
        If IsNt(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("idTransazione").Value) Then Exit Sub
        Dim FieldName As String = DataGrid2.Columns(e.ColumnIndex).Name
        'salvavalore mi serve per capire se devo cambiare qualcosa o no
        On Error Resume Next
        SalvaValore = DataGrid2.Rows(PosDgv1).Cells(FieldName).Value

    End Sub

End Class
