' Sets up and maintains the intra-community VAT entry form across its lifecycle. Load fills the
' lookup combo boxes from database queries, resets the module-level state and temporary data, and
' selects default values. Activated rebuilds the contact and payment lists only when the shared
' Ripeti flag is set. FormClosed calls Close_rrcd and Back_Form, and Resize keeps the grid and
' header label sized to the form.
Option Strict Off
Option Explicit On

Partial Friend Class I_IvaIntra
    Inherits System.Windows.Forms.Form

    Private Sub I_IvaIntra_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        TraduciFormI_IvaIntra()

        C_TassoRend = 1
        C_ValRend = ""

        CaricaValoriControlli.CaricaCB(ComboBox1, "SELECT Idpagamento, Descrizione From condizionipagamento ORDER BY  Descrizione", "descrizione", "idpagamento")
        CaricaValoriControlli.CaricaCB(DataCombo3, "SELECT Id, Descrizione From Valute ORDER BY  Descrizione", "descrizione", "id")
        CaricaValoriControlli.CaricaCB(DcProgetto, "SELECT ID, titolobreve From progetti ORDER BY titolobreve", "TitoloBreve", "id")

        CaricaDcBitem()

        ' Only sezionali flagged intra are listed, each labelled with the first two characters of
        ' its id followed by its description.
        CaricaValoriControlli.CaricaCB(DCSezionale, "SELECT IvaSezionale.ID,  LEFT(CAST(id AS NVARChar(18)), 2) + ' ' + descrizione  as descrizione From IvaSezionale  where intra =1 ORDER BY ivasezionale.id", "descrizione", "id")

        Sezionale_Iva = 0

        ' Temporary data is cleared before the insert is prepared, so the form starts empty.
        Elimina_tmp()
        Prepara_inserimento()

        DCSezionale.Text = CaricaValoriControlli.CaricaValore("ivasezionale", "LEFT(CAST(id AS NVARChar(18)), 2) + ' ' + descrizione  as descrizione", "id", Sezionale_Iva)
        C_ProgettoRendiconto = 10000001

        ' The two codes depend on the client language: P/PD for English, A/AR for any other
        ' language.
        If Id_LinguaClient = "EN" Then
            With Combo4
                .Items.Add("P")
                .Items.Add("PD")
            End With

        Else
            With Combo4
                .Items.Add("A")
                .Items.Add("AR")
            End With

        End If

        C_Valuta = 0
        Data.Text = Today

        Data_report.Text = Today

        saldoeuro.Text = "0,00"
        Saldo1.Text = "0,00"

        Command5.Visible = False

        ' From here on, a runtime error in a lookup skips to the next statement, so a failed query
        ' leaves a control unfilled instead of stopping Load.
        On Error Resume Next


        CaricaValoriControlli.CaricaCB(DataCombo2, "SELECT  IdContatto, NomeSocietà + ' ' + Badge as NomeSocieta From contatti ORDER BY NomeSocietà + ' ' + Badge", "NomeSocieta", "idcontatto")
        CaricaValoriControlli.CaricaCB(DcProgetto, "SELECT ID,TitoloBreve From progetti ORDER BY Titolobreve", "TitoloBreve", "id")
        CaricaValoriControlli.CaricaCB(ComboSede, "Select * from elencosedi order by città", "Città", "idsede")
        CaricaValoriControlli.CaricaCB(ComboSedeAmm, "Select * from elencosedi order by città", "Città", "idsede")

        C_SedeCompetenza = Id_SedeGlobale
        C_SedeAmm = Id_SedeGlobale
        DataCombo3.Text = CaricaValoriControlli.CaricaValore("valute", "descrizione", "id", C_Valuta)
        ComboSedeAmm.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
        ComboSede.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", C_SedeCompetenza)
        DataCombo2.Text = CaricaValoriControlli.CaricaValore("contatti", "NomeSocietà + ' ' + Badge", "idcontatto", C_Contatto)


        Dare.Text = "0,00"
        avere.Text = "0,00"

        ' UsaSedeAmm controls whether the administrative site combo and its label are shown.
        If UsaSedeAmm() Then
            ComboSedeAmm.Visible = True
            Label1.Visible = True
        Else
            ComboSedeAmm.Visible = False
            Label1.Visible = False
        End If


        On Error Resume Next
        Command5.Visible = True

        Check3.CheckState = System.Windows.Forms.CheckState.Checked


        C_Contatto = 0

        ' LaDataDef supplies the value stored in C_DataDef.
        C_DataDef = LaDataDef()

        Combo4.Focus()

        Prepara_inserimento()

        Frame2.Enabled = False

    End Sub

    Private Sub I_IvaIntra_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        On Error Resume Next
        Close_rrcd()
        Back_Form()
    End Sub

    Private Sub I_IvaIntra_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        ' The flag is cleared first, so one setting of Ripeti triggers only a single reload on the
        ' next activation.
        If Ripeti Then
            Ripeti = False
            sql = "SELECT  "
            sql = sql & vbCrLf & " IdContatto, "
            sql = sql & vbCrLf & " NomeSocietà + ' ' + Badge as NomeSocieta "
            sql = sql & vbCrLf & " From contatti "
            sql = sql & vbCrLf & " ORDER BY NomeSocietà  + ' ' + Badge"

            CaricaValoriControlli.CaricaCB(DataCombo2, sql, "NomeSocieta", "idcontatto")
            CaricaValoriControlli.CaricaCB(ComboBox1, "SELECT Idpagamento, Descrizione From condizionipagamento ORDER BY  Descrizione", "Descrizione", "Idpagamento")

            On Error Resume Next
            ' The lists were rebuilt above, so the current contact and payment are selected again
            ' by their ids.
            DataCombo2.Text = CaricaValoriControlli.CaricaValore("contatti", "NomeSocietà + ' ' + Badge", "idcontatto", C_Contatto)
            ComboBox1.Text = CaricaValoriControlli.CaricaValore("condizionipagamento ", "Descrizione", "Idpagamento", C_Pagamento)


        End If

    End Sub
    Private Sub I_IvaIntra_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Resize
        On Error Resume Next
        ' Leaves a 19-unit margin between the grid and the form's right edge.
        DataGrid2.Width = Me.Width - 19
        Label21.Width = Me.Width
        ' Because only X, Y and Width are specified, the label moves to the top-left corner and
        ' keeps its height, and the 0 passed for height is ignored.
        Label21.SetBounds(0, 0, Me.Width, 0, System.Windows.Forms.BoundsSpecified.X Or
                                           System.Windows.Forms.BoundsSpecified.Y Or System.Windows.Forms.BoundsSpecified.Width)

    End Sub

End Class
