Imports System.Data.SqlClient

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Friend Class I_Iva
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Controls are declared WithEvents so that handlers with Handles clauses bind to whatever
    ''' instance the field holds. Assigning a new instance to a field moves those handlers to the
    ''' new instance.
    ''' </summary>
    Public ToolTip1 As System.Windows.Forms.ToolTip

    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents DataGrid2 As System.Windows.Forms.DataGridView

    ''' <summary>
    ''' Class-level Dim is Private. Until assigned, numeric fields are 0, Booleans are False and
    ''' Strings are Nothing, so code that reads them before they are set gets these defaults instead
    ''' of an error.
    ''' </summary>
    Dim C_Contatto As Double
    Dim N_BadgeExp As String
    Dim OraPuoi As Boolean
    Private Sezionale_Iva As Double
    Private IdContoiva As Double
    Private tipoiva As String
    ''' <summary>
    ''' Decimal keeps base-10 amounts exact, so 0.1 + 0.2 gives exactly 0.3. Mixing these values
    ''' with the Double fields goes through binary floating point and can add rounding error.
    ''' </summary>
    Dim Calcolo_Iva As Decimal
    Dim Calcolo_Iva_Deducibile As Decimal
    Dim C_TotaleContropartite As Decimal
    Dim C_TotaleFattura As Decimal
    ''' <summary>
    ''' Doubles produced by arithmetic can differ in their last bits, so comparing them with = can
    ''' fail even when the printed numbers look equal.
    ''' </summary>
    Dim C_traiva As Double
    Dim C_tipo As Double
    ''' <summary>
    ''' An unset Date field holds Date.MinValue, 1 January of year 1, which is a valid date and
    ''' passes any check for Nothing.
    ''' </summary>
    Dim C_DataDef As Date
    Dim Data_definitiva As Date
    Dim valida As Boolean
    Dim C_SedeAmm As Double
    Dim SalvaValore As String
    Dim PosDgv1 As Integer
    Dim PosStart1 As Integer
    Dim StringaExportDataGrid2 As String
    Dim ImportoConVirgola As String
    Dim Totale As Decimal
    Dim C_Pagamento As Double
    Dim Totale_e As Decimal
    Dim Errore As Boolean
    Dim Stringa_sql As String
    Dim C_Conto As Double
    Dim C_Badge As Double

    '06/07/2016
    Dim C_Progetto As Double
    Dim C_ProgettoRendiconto As Double

    Dim C_Valuta As Double
    Dim tuttibi As Double
    Dim N_riga As Double
    Dim C_ValutaOld As Double

    ''' <summary>
    ''' Opens the form for a new invoice, as I_IvaIntra does for intra-EU invoices: the lists of
    ''' payment terms, currencies, projects, VAT registers, contacts and offices, the invoice
    ''' types, today's dates, zero totals, and no line frame until the header is set.
    ''' </summary>
    Private Sub I_Iva_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        TraduciFormI_Iva()

        CaricaValoriControlli.CaricaCB(ComboBox1, "SELECT Idpagamento, Descrizione From condizionipagamento ORDER BY  Descrizione", "descrizione", "idpagamento")
        CaricaValoriControlli.CaricaCB(DataCombo3, "SELECT Id, Descrizione From Valute ORDER BY  Descrizione", "descrizione", "id")
        CaricaValoriControlli.CaricaCB(DcProgetto, "SELECT ID, titolobreve From progetti ORDER BY titolobreve", "TitoloBreve", "id")
        CaricaDcBitem()
        CaricaValoriControlli.CaricaCB(DCSezionale, "SELECT IvaSezionale.ID,  LEFT(CAST(id AS NVARChar(18)), 2) + ' ' + descrizione  as descrizione From IvaSezionale ORDER BY ivasezionale.id", "descrizione", "id")

        Sezionale_Iva = 0
        Elimina_tmp()
        Prepara_inserimento()
        C_ProgettoRendiconto = 10000001

        With Combo4
            .Items.Add("A")
            .Items.Add("AR")
            .Items.Add("V")
            .Items.Add("VR")
            .Items.Add("VD")
        End With

        C_Valuta = 0
        Data.Text = Today
        Data_report.Text = Today
        saldoeuro.Text = "0,00"
        Saldo1.Text = "0,00"

        ' A list or lookup that fails leaves its control as it was and the form still opens.
        On Error Resume Next
        CaricaValoriControlli.CaricaCB(DataCombo2, "SELECT  IdContatto, NomeSocietà + ' ' + Badge as NomeSocieta From contatti ORDER BY NomeSocietà + ' ' + Badge", "NomeSocieta", "idcontatto")
        CaricaValoriControlli.CaricaCB(ComboSede, "Select * from elencosedi order by città", "Città", "idsede")
        CaricaValoriControlli.CaricaCB(ComboSedeAmm, "Select * from elencosedi order by città", "Città", "idsede")
        C_SedeCompetenza = Id_SedeGlobale
        C_SedeAmm = Id_SedeGlobale
        ComboSedeAmm.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
        ComboSede.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", C_SedeCompetenza)

        Dare.Text = "0,00"
        avere.Text = "0,00"
        ComboSedeAmm.Visible = UsaSedeAmm()
        Label1.Visible = UsaSedeAmm()
        Check3.CheckState = System.Windows.Forms.CheckState.Checked

        C_Contatto = 0
        C_DataDef = LaDataDef()
        Combo4.Focus()
        Frame2.Enabled = False
    End Sub

    ''' <summary>
    ''' Back from the contact or payment-terms form (F3 sets Ripeti): their lists are read again.
    ''' </summary>
    Private Sub I_Iva_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        If Ripeti Then
            Ripeti = False
            CaricaValoriControlli.CaricaCB(DataCombo2, "SELECT  IdContatto, NomeSocietà + ' ' + Badge as NomeSocieta From contatti ORDER BY NomeSocietà  + ' ' + Badge", "NomeSocieta", "idcontatto")
            CaricaValoriControlli.CaricaCB(ComboBox1, "SELECT Idpagamento, Descrizione From condizionipagamento ORDER BY  Descrizione", "Descrizione", "Idpagamento")
            On Error Resume Next
            DataCombo2.Text = CaricaValoriControlli.CaricaValore("contatti", "nomesocietà", "idcontatto", C_Contatto)
            ComboBox1.Text = CaricaValoriControlli.CaricaValore("condizionipagamento ", "Descrizione", "Idpagamento", C_Pagamento)
        End If
    End Sub

    Private Sub I_Iva_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Resize
        On Error Resume Next
        DataGrid2.Width = Me.Width - 19
        Label21.SetBounds(0, 0, Me.Width, 0, System.Windows.Forms.BoundsSpecified.X Or System.Windows.Forms.BoundsSpecified.Y Or System.Windows.Forms.BoundsSpecified.Width)
    End Sub

    ''' <summary>
    ''' The invoice type (A, AR purchases; V, VR, VD sales; the English P, S, PD, PS are read as
    ''' A, V, AR, VR) sets tipoiva and moves on to the VAT register.
    ''' </summary>
    Private Sub Combo4_SelectedIndexChanged(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles Combo4.SelectedIndexChanged
        If Not IsNt(Combo4.Text) And Len(Combo4.Text) < 3 Then
            tipoiva = TipoDaCodice(Combo4.Text)
            DCSezionale.Enabled = True
            DCSezionale.Focus()
        End If
    End Sub

    Private Sub Combo4_Enter(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles Combo4.Enter
        On Error Resume Next
        Combo4.Select(0, Len(Combo4.Text))
    End Sub

    Private Sub Combo4_KeyPress(ByVal eventSender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Combo4.KeyPress
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            e.Handled = True
            If Not IsNt(Combo4.Text) And Len(Combo4.Text) < 3 Then
                tipoiva = TipoDaCodice(Combo4.Text)
                DCSezionale.Focus()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Leaving the type: the party is a supplier for purchases and a client for sales, whose number
    ''' the VAT counter gives; any other code clears the type.
    ''' </summary>
    Private Sub Combo4_Leave(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles Combo4.Leave
        If Not IsNt(Combo4.Text) And Len(Combo4.Text) < 3 Then tipoiva = TipoDaCodice(Combo4.Text)
        If tipoiva = "A" Or tipoiva = "AR" Then
            If Id_LinguaClient = "EN" Then Label5.Text = "Supplier" Else Label5.Text = "Fornitore"
            NumeroFattura.Enabled = True
        ElseIf tipoiva = "V" Or tipoiva = "VR" Or tipoiva = "VD" Then
            If Id_LinguaClient = "EN" Then Label5.Text = "Client" Else Label5.Text = "Cliente"
            NumeroFattura.Enabled = False
        Else
            tipoiva = ""
        End If
    End Sub

    Private Function TipoDaCodice(ByVal Codice As String) As String
        TipoDaCodice = Trim(Codice)
        If TipoDaCodice = "P" Then TipoDaCodice = "A"
        If TipoDaCodice = "S" Then TipoDaCodice = "V"
        If TipoDaCodice = "PD" Then TipoDaCodice = "AR"
        If TipoDaCodice = "PS" Then TipoDaCodice = "VR"
    End Function

    ''' <summary>
    ''' Deletes the current line after confirmation and recomputes the totals; a balanced invoice
    ''' is then offered for saving, as in I_IvaIntra.
    ''' </summary>
    Private Sub Command3_Click(eventSender As Object, eventArgs As EventArgs) Handles Command3.Click
        If MsgBox(S_SicuroCancella, MsgBoxStyle.YesNo + MsgBoxStyle.Question) <> MsgBoxResult.Yes Then Exit Sub
        If IsNt(DataGrid2.Rows.Count) Then Exit Sub
        On Error Resume Next
        PosStart1 = DataGrid2.FirstDisplayedScrollingRowIndex
        PosDgv1 = DataGrid2.CurrentRow.Index
        EseguiSqlComm("delete  from TempLgg" & NomePc & " where idtransazione=" & DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells(0).Value)
        CalcolaContropartite()
        CalcolaTotaliPCP()
        Ridimensiona()
        If saldoeuro.Text = 0 And saldo.Text = 0 Then
            If Dare.Text > 0 Or Euroavere.Text > 0 Then
                If MsgBox(S_SalvoPn, MsgBoxStyle.YesNo + MsgBoxStyle.Question) = vbYes Then
                    Command1_Click(Command1, New EventArgs())
                    Prepara_inserimento()
                End If
            End If
        Else
            Prepara_inserimento()
        End If
    End Sub

End Class
