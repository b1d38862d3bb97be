' Sets up and keeps up a form for entering busta records over an ADODB connection. When first
' shown, it fills the employee, project, site, currency, creditor and state combo boxes, sets
' default dates and zero amounts, and empties this machine's temporary busta table. The shared
' flag Ripeti lets a later activation rebuild the employee and creditor lists, with employee types
' chosen by CheckLoco. Resize keeps the grid and bottom panel fitted to the window. Closing the
' form normalises flag columns in Partitadoppia, clears ripartita state and then calls Back_Form.
Imports VB = Microsoft.VisualBasic
Imports System.Windows.Forms
Imports ADODB
Partial Friend Class BustePagaHQ
	Inherits System.Windows.Forms.Form

    Public WithEvents Button1 As System.Windows.Forms.Button
    Public WithEvents Button2 As System.Windows.Forms.Button
    Public WithEvents CheckFC As System.Windows.Forms.CheckBox
    Public WithEvents Label68 As System.Windows.Forms.Label
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents Descrizione As System.Windows.Forms.TextBox
    Public WithEvents DcCreditore As System.Windows.Forms.ComboBox
    Public WithEvents Label5 As System.Windows.Forms.Label
    Public WithEvents Button6 As System.Windows.Forms.Button
    Public WithEvents Button3 As System.Windows.Forms.Button
    Public WithEvents CheckLoco As System.Windows.Forms.CheckBox
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents DcStati As System.Windows.Forms.ComboBox
    Public WithEvents Label6 As System.Windows.Forms.Label

    Private Sub BustePagaHQ_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

    End Sub

    Private Sub BustePagaHQ_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated

        ' The rebuild runs only while Ripeti is True, and the flag is cleared before any query, so
        ' a failing query ignored by Resume Next is not retried on the next activation.
        If Ripeti = True Then
            Ripeti = False
            On Error Resume Next

            sql = "SELECT  "
            sql = sql & vbCrLf & "IdContatto"
            sql = sql & vbCrLf & ", NomeSocietà + ' ' + Badge as nomesocietà "
            sql = sql & vbCrLf & "From "
            sql = sql & vbCrLf & "contatti "
            sql = sql & vbCrLf & "WHERE "

            ' CheckLoco switches the employee list between contacts of type 7 and contacts of
            ' types 4, 5, 19 or 20, while the creditor list below always excludes type 7.
            If CheckLoco.Checked = True Then
                sql = sql & vbCrLf & "IdTipoAnagrafica = 7"
            Else
                sql = sql & vbCrLf & "IdTipoAnagrafica = 4 OR IdTipoAnagrafica = 5 OR IdTipoAnagrafica = 19 OR IdTipoAnagrafica = 20"
            End If
            sql = sql & vbCrLf & "ORDER BY NomeSocietà + ' ' + Badge"
            CaricaCB2(BPNDipendente, sql, "nomesocietà", "idcontatto")

            CaricaCB2(DcCreditore, "SELECT  IdContatto, NomeSocietà + ' ' + Badge as nomesocietà From contatti WHERE NOT IdTipoAnagrafica = 7 ORDER BY NomeSocietà + ' ' + Badge", "nomesocietà", "idcontatto")

            ' Shows the names for the ids held in C_Contatto and C_Creditore; Shown sets both to 0
            ' after its own lookup.
            BPNDipendente.Text = CaricaValore("contatti", "NomeSocietà + ' ' + Badge", "idcontatto", C_Contatto)

            DcCreditore.Text = CaricaValore("contatti", "NomeSocietà + ' ' + Badge", "idcontatto", C_Creditore)


        End If
    End Sub


    Private Sub BustePagaHQ_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Resize

        ' Errors are ignored so that a failing size assignment doesn't stop the remaining layout
        ' steps.
        On Error Resume Next
        DGBustaPaga.Width = Me.Width - 25
        ' The grid fills the space above the panel; for example, a 600 high form with grid top 100
        ' and panel height 80 gives a grid height of 600-100-55-80 = 365.
        DGBustaPaga.Height = Me.Height - DGBustaPaga.Top - 55 - BPNPanel1.Height

        BPNLabel21.Width = Me.Width
        ' The height argument of 0 is not applied because BoundsSpecified leaves out Height.
        BPNLabel21.SetBounds(0, 0, Me.Width, 0, Windows.Forms.BoundsSpecified.X Or Windows.Forms.BoundsSpecified.Y Or Windows.Forms.BoundsSpecified.Width) 'Allinea a sinistra

        Dim TopPannello As Integer = DGBustaPaga.Top + DGBustaPaga.Height + 12
        ' Places the panel 12 pixels below the grid, at the grid's width, keeping its own height;
        ' in the example above its top is 100+365+12 = 477.
        BPNPanel1.SetBounds(12, TopPannello, DGBustaPaga.Width, 0, Windows.Forms.BoundsSpecified.X Or Windows.Forms.BoundsSpecified.Y Or Windows.Forms.BoundsSpecified.Width)
        TopPannello = DGBustaPaga.Top + DGBustaPaga.Height + 12 + BPNPanel1.Height

    End Sub

    Private Sub BustePagaHQ_Shown(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Shown

        C_Valuta = 1001 'corrisponde a EUR

        Ripeti = False

        BPNData.Text = Today
        BPNDataBusta.Text = Today
        BPNSaldo1.Text = "0,00"

        InizializzaBusta()

        sql = "SELECT  "
        sql = sql & vbCrLf & "IdContatto"
        sql = sql & vbCrLf & ", NomeSocietà + ' ' + Badge as nomesocietà "
        sql = sql & vbCrLf & "From "
        sql = sql & vbCrLf & "contatti "
        sql = sql & vbCrLf & "WHERE IdTipoAnagrafica = 4 OR IdTipoAnagrafica = 5 OR IdTipoAnagrafica = 19 OR IdTipoAnagrafica = 20"
        sql = sql & vbCrLf & "ORDER BY NomeSocietà + ' ' + Badge"
        CaricaCB2(BPNDipendente, sql, "nomesocietà", "idcontatto")

        CaricaCB2(BPNDcProgetto, "SELECT ID,TitoloBreve From progetti Where Chiuso = 0 OR (year(IdDateProroga)>= year(GETDATE())-1) ORDER BY Titolobreve", "TitoloBreve", "id")
        CaricaCB2(BPNComboSede, "Select * from elencosedi order by città", "Città", "idsede")
        CaricaCB2(BPNField, "Select * from elencosedi order by città", "Città", "idsede")

        CaricaCBValute2(BPNDcValuta)

        CaricaCB2(DcCreditore, "SELECT  IdContatto, NomeSocietà + ' ' + Badge as nomesocietà From contatti WHERE NOT IdTipoAnagrafica = 7 ORDER BY NomeSocietà + ' ' + Badge", "nomesocietà", "idcontatto")
        ' Both the competence site and the administrative site start at the global site, so the
        ' two site combos first show the same city.
        C_SedeCompetenza = Id_SedeGlobale
        C_SedeAmm = Id_SedeGlobale

        BPNDcValuta.Text = CaricaValore("valute", "descrizione", "id", C_Valuta)

        BPNField.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)

        BPNComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeCompetenza)

        BPNDipendente.Text = CaricaValore("contatti", "NomeSocietà + ' ' + Badge", "idcontatto", C_Contatto)
        ' Nz turns a null account into 0 before it is used as the lookup key.
        C_Conto = Nz(C_Conto, 0)
        BPNDCBItem.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_Conto)

        sql = "SELECT "
        sql = sql & vbCrLf & "Stati.IdStato"
        sql = sql & vbCrLf & ", DescStato "
        sql = sql & vbCrLf & "FROM stati"
        ' The inner join with GROUP BY lists each state once, and only states that have at least
        ' one site in ElencoSedi.
        sql = sql & vbCrLf & "INNER JOIN ElencoSedi On Elencosedi.idStato= Stati.IdStato"
        sql = sql & vbCrLf & " GROUP BY "
        sql = sql & vbCrLf & "Stati.IdStato"
        sql = sql & vbCrLf & ", DescStato "
        sql = sql & vbCrLf & " order by descstato"
        CaricaCB(DcStati, sql, "descstato", "idStato")
        ' A null state falls back to id 1, so the lookup below always gets a key.
        If IsDBNull(C_Stato) Then
            C_Stato = 1
        End If

        DcStati.Text = CaricaValore("Stati", "DescStato", "idStato", C_Stato)

        ' The temp table name ends with NomePc, so each machine clears only its own working table.
        sql = "delete " & " from TempLggBusta" & NomePc
        cn.Execute(sql)

        BPNFrame2.Enabled = True
        BPNDare.Text = "0,00"
        BPNAvere.Text = "0,00"
        ' The administrative-site combo and its label are shown only when UsaSedeAmm returns True.
        If UsaSedeAmm() = True Then
            BPNField.Visible = True
            BPNLabel1.Visible = True
        Else
            BPNField.Visible = False
            BPNLabel1.Visible = False
        End If

        ' From here on errors are skipped, so a failing translation still lets the id reset and
        ' the focus call below run.
        On Error Resume Next
        Stringa = Id_LinguaClient
        TraduciFormBustePagaHQ()
        BPNCommand5.Visible = True


        ' Cleared only after their names were loaded above, so a later Activated refresh uses
        ' whatever ids are set after this point.
        C_Contatto = 0
        C_Creditore = 0

        BPNData.Focus()
        Exit Sub
ERR_COM:
        MsgBox(Err.Description)
        SalvaInTxtComando(sql)
        Resume Next

    End Sub


    Private Sub BustePagaHQ_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        ' Errors are ignored so that each update is still tried if an earlier one fails.
        On Error Resume Next
        sql = "Update Partitadoppia set Correzione = 0 where Correzione IS NULL"
        cn.Execute(sql)
        sql = "Update Partitadoppia set Spunta = 0 where Spunta IS NULL"
        cn.Execute(sql)
        sql = "Update Partitadoppia set ReportLocked = 0 where ReportLocked IS NULL"
        cn.Execute(sql)
        ' Nulls are set to 0 first, then -1, the VB True value, becomes 1; other values are left
        ' unchanged.
        sql = "Update Partitadoppia set definito = 0 where definito IS NULL"
        cn.Execute(sql)
        sql = "Update Partitadoppia set definito = 1 where definito = -1"
        cn.Execute(sql)
        ' Ripartita state is reset before Back_Form is called, so the next form starts without it.
        N_transizioneRipartita = 0
        Sede_PassaggioRipartita = 0

        Back_Form()
    End Sub

End Class
