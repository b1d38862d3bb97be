' Loads one double-entry transaction, picked through shared identifiers in
' Controlla_correzione_Buste, into a form for redistributing its amount. When the form is
' activated with Variabili.Ripeti set, the Activated handler reads the transaction's rows whose
' account has idmastro 1 or 4. It sums their local and euro amounts into the net amount to
' redistribute, shows the origin sites and projects, fills the site and project pickers and checks
' the origin dates. Closing the form clears the shared transaction and site identifiers before
' Back_Form runs. Resizing keeps the grid and the header label as wide as the form.
Option Strict Off
Option Explicit On
Imports System.Security
Imports System.ComponentModel
Imports System.Data.SqlClient
Imports stdole
Partial Friend Class M_RipartisciCorMR
    Inherits System.Windows.Forms.Form

    Public WithEvents ProgettoOr As System.Windows.Forms.TextBox
    Public WithEvents Label34 As System.Windows.Forms.Label
    Public WithEvents Command3 As System.Windows.Forms.Button
    Public WithEvents Label7 As System.Windows.Forms.Label
    Public WithEvents Label12 As System.Windows.Forms.Label
    Public WithEvents DatareportOrigine As System.Windows.Forms.TextBox
    Public WithEvents DataOrigine As System.Windows.Forms.TextBox
    Public WithEvents Frame2 As System.Windows.Forms.GroupBox
    Public WithEvents Perc As System.Windows.Forms.TextBox
    Public WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Public WithEvents DataGrid2 As System.Windows.Forms.DataGridView

    ''' <summary>
    ''' Origin marker kept by the form; the FormClosed handler resets it to zero.
    ''' </summary>
    Private N_Origine As Double
    Dim AvereOrigine As Decimal
    Dim DareOrigine As Decimal
    ''' <summary>
    ''' Net amount of the origin transaction: local deposits minus local withdrawals, or the euro
    ''' difference when IsNt rejects the local one.
    ''' </summary>
    Dim ImportoDaRipartire As Double
    Dim Non_Possibile As Boolean
    ''' <summary>
    ''' SedeDare, SedeAvere, LocaleDare and LocaleAvere are running totals over the origin rows,
    ''' reset to zero before each load.
    ''' </summary>
    Dim SedeDare As Decimal
    Dim SedeAvere As Decimal
    Dim LocaleDare As Decimal
    Dim C_Donor As Double
    Dim LocaleAvere As Decimal
    Dim C_Valuta As Double
    Dim VerificaSeBustaBaga As Boolean
    Dim C_SedeAmm As Double
    Dim C_Sede As Double
    Dim C_IdGruppoTransitorio As Double
    Dim C_contoTransitorio As Double
    Dim C_SedeC As Double
    ''' <summary>
    ''' Origin project, reporting project, administrative site and competence site, taken from the
    ''' last row read in the load loop.
    ''' </summary>
    Dim C_progettorendicontoOrigine As Double, C_progettoOrigine As Double
    Dim C_sedeAmmOrigine As Double, C_SedeCompetenzaOrigine As Double
    Private WithEvents ShowAllLabel As ToolStripStatusLabel
    Public WithEvents ComboSedeAmm As System.Windows.Forms.ComboBox
    Public WithEvents ComboSede As System.Windows.Forms.ComboBox
    Public WithEvents DcProgetto As System.Windows.Forms.ComboBox
    Public WithEvents Label24 As System.Windows.Forms.Label
    Public WithEvents SedeCompetenzaOrigine As System.Windows.Forms.TextBox
    Public WithEvents ProgettoOrigineComp As System.Windows.Forms.TextBox
    Public WithEvents sedeAmmOriginale As System.Windows.Forms.TextBox
    Public WithEvents PropOrigine As System.Windows.Forms.TextBox
    Public WithEvents TotaleOriginale As System.Windows.Forms.TextBox
    Public WithEvents Nrmov As System.Windows.Forms.TextBox
    Public WithEvents saldoeuro As System.Windows.Forms.TextBox
    Public WithEvents avere As System.Windows.Forms.TextBox
    Public WithEvents Dare As System.Windows.Forms.TextBox
    Public WithEvents DataGrid1 As System.Windows.Forms.DataGridView
    Public WithEvents Label21 As System.Windows.Forms.Label

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Keeps the grid 19 units narrower than the form and stretches Label21 across the top edge at
    ''' X=0, Y=0, leaving its height unchanged.
    ''' </summary>
    Private Sub M_RipartisciCorMR_Resize(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles Me.Resize
        On Error Resume Next

        DataGrid1.Width = Me.Width - 19
        Label21.Width = Me.Width
        Label21.SetBounds(0, 0, Me.Width, 0, Windows.Forms.BoundsSpecified.X Or Windows.Forms.BoundsSpecified.Y Or Windows.Forms.BoundsSpecified.Width)
    End Sub
    ''' <summary>
    ''' Zeroes every shared transaction, site and transfer identifier tied to this correction, so a
    ''' later form does not pick up this transaction, then calls Back_Form.
    ''' </summary>
    Private Sub M_RipartisciCorMR_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        On Error Resume Next
        N_Origine = 0
        Controlla_correzione_Buste.N_transizioneStorno = 0
        Controlla_correzione_Buste.Sede_PassaggioStorno = 0
        Controlla_correzione_Buste.N_transizioneRipartita = 0
        Controlla_correzione_Buste.Sede_PassaggioRipartita = 0
        VariabiliComuni.N_transizione = 0
        VariabiliComuni.Id_Transazione = 0
        VariabiliComuni.Sede_Passaggio = 0
        VariabiliComuni.Id_Transferhq = 0
        VariabiliComuni.N_transizione = 0
        VariabiliComuni.Sede_Passaggio = 0
        VariabiliComuni.Id_Transferhq = 0

        Back_Form()
    End Sub
    Private Sub M_RipartisciCorMR_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        Dim I As Double
        ' Activated fires each time the form regains focus, so the flag limits loading to one pass
        ' per time Ripeti is set; switching back to the form does not reload it.
        If Variabili.Ripeti = True Then
            Variabili.Ripeti = False

            ' Temporary distributions are loaded and Close_rrcd runs before rrcd4 is opened below.
            Controlla_correzione_Buste.CaricaTempRipartizioni()
            Close_rrcd()
            Non_Possibile = False
            Nrmov.Text = Controlla_correzione_Buste.N_transizioneRipartita
            C_Sede = Controlla_correzione_Buste.Sede_PassaggioRipartita
            On Error Resume Next
            ' UsaSedeAmm decides whether the administrative site picker and its label are shown.
            If UsaSedeAmm() = True Then
                ComboSedeAmm.Visible = True
                Label24.Visible = True
            Else
                ComboSedeAmm.Visible = False
                Label24.Visible = False
            End If
            On Error Resume Next
            Call Ridimensiona()

            Cursor = Cursors.Default

            Variabili.Ripeti = False

            C_Donor = 0
            ' Selects the rows of the transaction number and site passed through
            ' Controlla_correzione_Buste, limited to accounts whose idmastro is 1 or 4.
            tblinput1 = "SELECT P.* FROM PartitaDoppia P inner join conti c on c.idconto = P.idconto WHERE  "
            tblinput1 = tblinput1 & " numerotransazione = " & Controlla_correzione_Buste.N_transizioneRipartita
            tblinput1 = tblinput1 & " and P.idsede = " & Controlla_correzione_Buste.Sede_PassaggioRipartita
            tblinput1 = tblinput1 & " and (c.idmastro = 1 or c.idmastro = 4) "

            rrcd4.Open(tblinput1, cn, 1, 2)

            LocaleDare = 0
            LocaleAvere = 0
            SedeDare = 0
            SedeAvere = 0

            ' Amounts are added up across all rows, while project, site, currency and badge values
            ' are overwritten each row, so the last row's values remain.
            Do While Not rrcd4.EOF

                C_progettoOrigine = rrcd4.Fields("idprogetto").Value
                C_progettorendicontoOrigine = rrcd4.Fields("idprogettorendiconto").Value
                C_SedeCompetenzaOrigine = rrcd4.Fields("idsedecompetenza").Value

                C_Valuta = rrcd4.Fields("IdValuta").Value
                C_sedeAmmOrigine = rrcd4.Fields("idsedeamm").Value
                ' The administrative site is taken over only when IsNt accepts it; otherwise
                ' C_SedeAmm keeps its earlier value and may be filled from the competence site
                ' below.
                If Not IsNt(C_sedeAmmOrigine) Then
                    C_SedeAmm = C_sedeAmmOrigine
                    ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_sedeAmmOrigine)
                    sedeAmmOriginale.Text = CaricaValore("elencosedi", "città", "idsede", C_sedeAmmOrigine)
                End If

                LocaleDare = LocaleDare + rrcd4.Fields("importodepositi").Value
                LocaleAvere = LocaleAvere + rrcd4.Fields("importoprelievi").Value
                SedeDare = SedeDare + rrcd4.Fields("eurodepositi").Value
                SedeAvere = SedeAvere + rrcd4.Fields("europrelievi").Value
                If Not IsNt(rrcd4.Fields("Badge").Value) Then
                    N_Badge = rrcd4.Fields("Badge").Value
                End If

                Nrmov.Text = rrcd4.Fields("numerotransazione").Value
                ' Nrmov ends up showing the shared transaction number rather than the value read
                ' from the row.
                Nrmov.Text = Controlla_correzione_Buste.N_transizioneRipartita
                C_Sede = Controlla_correzione_Buste.Sede_PassaggioRipartita

                rrcd4.MoveNext()
            Loop

            ImportoDaRipartire = 0

            If Not IsNt(LocaleDare - LocaleAvere) Then
                ImportoDaRipartire = LocaleDare - LocaleAvere
            Else
                ImportoDaRipartire = SedeDare - SedeAvere
            End If
            rrcd4.Close()

            PropOrigine.Text = FormatNumber(0, 2)

            ' Example: local deposits 250 and withdrawals 100 give 150, shown as 150 with two
            ' decimals.
            If Not IsNt(ImportoDaRipartire) Then
                TotaleOriginale.Text = FormatNumber(ImportoDaRipartire, 2)
            Else
                TotaleOriginale.Text = FormatNumber(0, 2)
            End If

            CaricaCB(ComboSedeAmm, "Select * from elencosedi order by città", "Città", "idsede")
            CaricaCB(ComboSede, "Select * from elencosedi order by città", "Città", "idsede")
            C_SedeC = 0
            ' C_SedeCompetenza is not declared in this form; if IsNt rejects it, C_SedeC stays 0.
            If Not IsNt(C_SedeCompetenza) Then
                C_SedeC = C_SedeCompetenza
            End If

            If Not IsNt(C_SedeC) Then
                ' Falls back to the competence site as administrative site when none was found in
                ' the origin rows.
                If IsNt(C_SedeAmm) And Not IsNt(C_SedeC) Then
                    C_SedeAmm = C_SedeC
                End If
            End If

            ' Set again after CaricaCB refilled ComboSedeAmm, so the displayed city matches the
            ' origin site on the refreshed list.
            ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
            sedeAmmOriginale.Text = CaricaValore("elencosedi", "città", "idsede", C_sedeAmmOrigine)
            SedeCompetenzaOrigine.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeCompetenzaOrigine)

            Variabile_passaggio = C_Sede

            Call Ridimensiona()
            ' Only projects whose chiuso is 0 or null are offered, ordered by short title.
            CaricaCB(DcProgetto, "SELECT ID,TitoloBreve, Description, Type, Number From progetti  where chiuso=0 or chiuso is null   ORDER BY Titolobreve", "titolobreve", "id")
            On Error Resume Next
            ProgettoOrigineComp.Text = CaricaValore("progetti", "titolobreve", "id", C_progettorendicontoOrigine)
            ProgettoOr.Text = CaricaValore("progetti", "titolobreve", "id", C_progettoOrigine)

            On Error Resume Next
            Call VisualizzaOrigine()
            ' Repeated after VisualizzaOrigine, so the boxes end with the titles looked up from
            ' the origin project ids.
            ProgettoOrigineComp.Text = CaricaValore("progetti", "titolobreve", "id", C_progettorendicontoOrigine)
            ProgettoOr.Text = CaricaValore("progetti", "titolobreve", "id", C_progettoOrigine)

            ' Both sides start at zero. A positive amount goes to AvereOrigine and a negative one
            ' is flipped to DareOrigine: 150 gives Avere 150, Dare 0; -80 gives Dare 80, Avere 0.
            DareOrigine = "0,00"
            AvereOrigine = "0,00"
            If (ImportoDaRipartire > 0) Then
                AvereOrigine = CStr(ImportoDaRipartire)
            Else
                DareOrigine = CStr(ImportoDaRipartire * (-1))
            End If

            ' Calcola_balance runs once with the origin amount set and once with both sides back
            ' at zero, so the handler leaves these fields at zero.
            Calcola_balance()

            AvereOrigine = "0,00"

            DareOrigine = "0,00"

            Call Calcola_balance()
            Call VisualizzaProporzione()

            Dim c, d As Date
            ' If either date box does not convert to a date, control jumps to L0 and skips the
            ' date check, the payslip flag and the balance display.
            On Error GoTo L0
            c = DataOrigine.Text
            d = DatareportOrigine.Text

            ' On a rejected date pair, both dates are reset to the day after DataDef and the rest
            ' of the load is skipped. DateSerial rolls over month ends, so 31 January becomes 1
            ' February.
            If ControllaDate(c, d, C_progettorendicontoOrigine, Controlla_correzione_Buste.Sede_PassaggioRipartita) = False Then
                MsgBox(S_WrongDate(), MsgBoxStyle.Critical)
                DataInizioElaborazione()
                DataOrigine.Text = DateSerial(Year(DataDef), Month(DataDef), Day(DataDef) + 1)
                DatareportOrigine.Text = DateSerial(Year(DataDef), Month(DataDef), Day(DataDef) + 1)
                Exit Sub
            End If
            ' VerificaSeBustaBaga is only ever set to True here; this handler never clears it.
            If VerificaBustePaga = True Then
                VerificaSeBustaBaga = True

            End If
            On Error Resume Next

            ' Balance shown is Dare minus avere: Dare 100 and avere 30 give 70, formatted with two
            ' decimals.
            I = 0

            If Not IsDBNull(CDbl(Dare.Text)) Then
                I = Dare.Text
            End If

            If Not IsDBNull(CDbl(avere.Text)) Then
                I = I - avere.Text
            End If
            saldoeuro.Text = FormatNumber(I, 2)

            DataOrigine.Focus()
L0:
        Else

        End If


    End Sub

End Class
