' Event handlers that walk the user through picking the project, the office and the administrative
' office of the invoice, in that order, and then hand focus to DataCombo2. C_ProgettoRendiconto,
' C_SedeCompetenza, C_SedeAmm and C_Valuta carry the choices between the handlers. Each field
' commits its value through SelectionChangeCommitted, or through Enter or Tab in KeyPress, and
' then moves focus to the next field. A project above 10000001 fills the office itself, so
' ComboSede's Enter handler moves straight past that field.
Imports System.Data.SqlClient

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class I_Iva_ModificaModifica
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents DataGrid2 As System.Windows.Forms.DataGridView
    Friend WithEvents Panel1 As System.Windows.Forms.Panel

    Private C_Contatto As Double
    Private C_Badge As Double
    Private OraPuoi As Boolean
    Private Sezionale_Iva As Double
    Private IdContoiva As Double

    Private tipoiva As String

    Private Calcolo_Iva As Decimal
    Private Calcolo_Iva_Deducibile As Decimal
    Private C_TotaleContropartite As Decimal
    Private C_TotaleFattura As Decimal
    Private C_traiva As Double
    Private C_tipo As Double
    Private C_TassoRend As Double
    Private C_valRend As String
    Private C_DataDef As DateTime
    Private Data_definitiva As DateTime

    Private valida As Boolean

    Private IdGruppoIva As Double
    ''' <summary>
    ''' The administrative office id; each handler that reads it first sets it to Id_SedeGlobale
    ''' when IsNt reports it empty.
    ''' </summary>
    Private C_SedeAmm As Double
    Dim Command01 As SqlCommand
    Dim PosDgv1 As Integer
    Dim PosStart1 As Integer
    Private Nr_ContatorePd As Double
    Private Nr_ContatorePdGC As Double
    Private StringaExportDataGrid2 As String
    Private ImportoConVirgola As String
    Private Totale As Decimal
    Private C_Pagamento As Double
    Private Totale_e As Decimal
    Private Errore As Boolean
    Private Stringa_sql As String
    Private Intra As Boolean
    Private C_Conto As Double
    Private C_Progetto As Double
    ''' <summary>
    ''' Copy of C_Progetto that ProgettoScelto and ComboSede_Enter test against the 10000001
    ''' threshold.
    ''' </summary>
    Private C_ProgettoRendiconto As Double
    ''' <summary>
    ''' Currency id, set to 1001 by ProgettoScelto only when empty, so a currency already chosen is
    ''' kept.
    ''' </summary>
    Private C_Valuta As Double
    Private tuttibi As Double
    Private SalvaValore As String
    Private N_BadgeExp As String
    Private N_riga As Double
    Private C_ValutaOld As Double
    Private N_riga_intestazione As Double
    ''' <summary>
    ''' The project, office and administrative office of the invoice under correction, chosen as
    ''' in I_Iva: a project above 10000001 brings its office and a default currency, an office
    ''' opens the line frame, and focus moves on to the contact.
    ''' </summary>
    Private Sub DcProgetto_SelectionChangeCommitted(ByVal sender As Object, ByVal e As EventArgs) Handles DcProgetto.SelectionChangeCommitted
        ' Leaves every field untouched when no list item is committed.
        If DcProgetto.SelectedValue Is Nothing Then Exit Sub
        C_Progetto = DcProgetto.SelectedValue
        C_ProgettoRendiconto = C_Progetto
        ProgettoScelto()
        ' Runs after ProgettoScelto, so the project combo shows the short title for the id that
        ' was just committed.
        DcProgetto.Text = CaricaValore("progetti", "titolobreve", "id", C_ProgettoRendiconto)
    End Sub

    Private Sub DcProgetto_KeyPress(ByVal eventSender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DcProgetto.KeyPress
        ' Codes 13 and 9 are Enter and Tab. The handler reuses the stored C_ProgettoRendiconto and
        ' does not read the typed text.
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            e.Handled = True
            ProgettoScelto()
        End If
    End Sub

    Private Sub ProgettoScelto()
        ' The comparison is strict, so 10000001 itself and lower ids skip the lookups and only
        ' move focus.
        If IsNt(C_ProgettoRendiconto) = False And C_ProgettoRendiconto > 10000001 Then
            C_SedeCompetenza = Sede_progetto(C_ProgettoRendiconto)
            If IsNt(C_SedeAmm) Then C_SedeAmm = Id_SedeGlobale
            If IsNt(C_Valuta) Then C_Valuta = 1001
            ' The currency list is reloaded before DataCombo3.Text is set, so the text can match
            ' an entry in the fresh list.
            CaricaCB(DataCombo3, "Select id, descrizione from valute order by descrizione", "descrizione", "id")
            DataCombo3.Text = CaricaValore("valute", "descrizione", "id", C_Valuta)
            ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
            ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeCompetenza)
        End If
        ' Focus moves in every case, and ComboSede_Enter then decides whether the office field is
        ' skipped.
        ComboSede.Focus()
    End Sub

    Private Sub DcProgetto_Leave(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles DcProgetto.Leave
        ' Loads DcBitem on every exit from the project field, whether or not a project was
        ' committed.
        CaricaDcBitem()
    End Sub

    Private Sub ComboSede_SelectionChangeCommitted(ByVal sender As Object, ByVal e As EventArgs) Handles ComboSede.SelectionChangeCommitted
        If ComboSede.SelectedValue Is Nothing Then Exit Sub
        C_SedeCompetenza = ComboSede.SelectedValue
        ComboSede.Text = ComboSede.GetItemText(ComboSede.SelectedItem)
        SedeScelta()
    End Sub

    Private Sub ComboSede_Enter(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles ComboSede.Enter
        ' A project above 10000001 has given the office already: the field is passed over.
        If C_ProgettoRendiconto > 10000001 Then
            ' SedeScelta moves focus on again, so after a project above the threshold the cursor
            ' lands on ComboSedeAmm or DataCombo2.
            SedeScelta()
        Else
            ' Selecting the whole text lets typing replace the current office name.
            ComboSede.Select(0, Len(ComboSede.Text))
        End If
    End Sub

    Private Sub ComboSede_KeyPress(ByVal eventSender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboSede.KeyPress
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            e.Handled = True
            ' Without a stored office, Enter or Tab does nothing and focus stays here.
            If IsNt(C_SedeCompetenza) = False Then SedeScelta()
        End If
    End Sub

    Private Sub SedeScelta()
        If IsNt(C_SedeAmm) Then C_SedeAmm = Id_SedeGlobale
        ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
        Frame2.Enabled = True
        DataGrid2.Visible = True
        ' UsaSedeAmm decides whether the administrative office gets its own stop or is passed
        ' over.
        If UsaSedeAmm() = True Then
            ComboSedeAmm.Focus()
        Else
            DataCombo2.Focus()
        End If
    End Sub

    Private Sub ComboSedeAmm_SelectionChangeCommitted(ByVal sender As Object, ByVal e As EventArgs) Handles ComboSedeAmm.SelectionChangeCommitted
        If ComboSedeAmm.SelectedValue Is Nothing Then Exit Sub
        C_SedeAmm = ComboSedeAmm.SelectedValue
        ComboSedeAmm.Text = ComboSedeAmm.GetItemText(ComboSedeAmm.SelectedItem)
        If IsNt(C_SedeAmm) = False Then DataCombo2.Focus()
    End Sub

    Private Sub ComboSedeAmm_Enter(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles ComboSedeAmm.Enter
        ' Filling the default on entry means the field never opens blank.
        If IsNt(C_SedeAmm) Then C_SedeAmm = Id_SedeGlobale
        ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
        ComboSedeAmm.Select(0, Len(ComboSedeAmm.Text))
    End Sub

    Private Sub ComboSedeAmm_KeyPress(ByVal eventSender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboSedeAmm.KeyPress
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            e.Handled = True
            If IsNt(C_SedeAmm) = False Then DataCombo2.Focus()
        End If
    End Sub

End Class
