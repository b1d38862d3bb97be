' Windows form that sets up and lays out a pay-slip correction window. When the form is first
' shown, it seeds shared globals, fills its combo boxes from the database and selects each combo's
' starting entry by looking up stored ids. It then lays out the controls and computes the balance.
' Resize keeps the grid and the bottom panel filling the window. On close, it normalises flag
' columns in Partitadoppia for the whole table, clears the shared ripartition globals and hands
' control back through Back_Form.
Imports ADODB

Partial Friend Class BustePagaHQCorr
    Inherits System.Windows.Forms.Form

    Public WithEvents Button2 As System.Windows.Forms.Button
    Public WithEvents Button1 As System.Windows.Forms.Button
    Public WithEvents Label68 As System.Windows.Forms.Label
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents Label5 As System.Windows.Forms.Label
    Public WithEvents Button6 As System.Windows.Forms.Button
    Public WithEvents Button3 As System.Windows.Forms.Button
    Public WithEvents Button4 As System.Windows.Forms.Button
    Public WithEvents CheckLoco As System.Windows.Forms.CheckBox
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents DcStati As System.Windows.Forms.ComboBox
    Public WithEvents Label6 As System.Windows.Forms.Label

    ''' <summary>
    ''' C_Valuta and C_Creditore must be set before the lookups that read them further down. With On
    ''' Error Resume Next, a failing step does not stop the handler, and execution continues with
    ''' the next statement.
    ''' </summary>
    Private Sub BustePagaHQ_Shown(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Shown
        On Error Resume Next

        C_Valuta = 1001
        C_Creditore = 0

        ' Both date fields start at today. The saldo field starts at zero, written with a comma as
        ' the decimal separator.
        Me.BPNData.Text = Today
        Me.BPNDataBusta.Text = Today
        Me.BPNSaldo1.Text = "0,00"
        Close_rrcd()
        LoadBusta()

        VisualizzaTesta()

        CaricaStdBustaMancanti()

        Ripartisci = False

        ' Employees are only contacts with type 4, 5, 19 or 20. Each entry shows the company name
        ' and badge joined by a space, and the lookup that selects the employee builds the same
        ' text so it can match an entry.
        sql = "SELECT  "
        sql = sql & vbCrLf & "IdContatto"
        sql = sql & vbCrLf & ", NomeSocietà + ' ' + Badge as nomesocietà "
        sql = sql & vbCrLf & "From "
        sql = sql & vbCrLf & "contatti "
        sql = sql & vbCrLf & "WHERE IdTipoAnagrafica = 4 OR IdTipoAnagrafica = 5 OR IdTipoAnagrafica = 19 OR IdTipoAnagrafica = 20"
        sql = sql & vbCrLf & "ORDER BY NomeSocietà + ' ' + Badge"

        CaricaCB2(Me.BPNDipendente, sql, "nomesocietà", "idcontatto")
        CaricaCB2(Me.BPNDcProgetto, "SELECT ID,TitoloBreve From progetti Where Chiuso = 0 ORDER BY Titolobreve", "TitoloBreve", "id")
        ' The same site list fills two combos, but the code selects their entries from different
        ' globals: C_SedeAmm and C_SedeCompetenza.
        CaricaCB2(Me.BPNComboSede, "Select * from elencosedi order by città", "Città", "idsede")
        CaricaCB2(Me.BPNField, "Select * from elencosedi order by città", "Città", "idsede")

        CaricaCBValute2(Me.BPNDcValuta)

        ' The creditor list takes every contact except type 7. C_Creditore was just set to 0, so
        ' the lookup runs for id 0.
        CaricaCB2(DcCreditore, "SELECT  IdContatto, NomeSocietà + ' ' + Badge as nomesocietà From contatti WHERE NOT IdTipoAnagrafica = 7 ORDER BY NomeSocietà + ' ' + Badge", "nomesocietà", "idcontatto")
        DcCreditore.Text = CaricaValore("contatti", "NomeSocietà + ' ' + Badge", "idcontatto", C_Creditore)

        BPNCaricaDcBitem()
        Me.BPNDcValuta.Text = CaricaValore("valute", "descrizione", "id", C_Valuta)

        Me.BPNField.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
        Me.BPNComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeCompetenza)
        Me.BPNDipendente.Text = CaricaValore("contatti", "NomeSocietà + ' ' + Badge", "idcontatto", C_Contatto)
        Me.BPNDcProgetto.Text = CaricaValore("progetti", "titolobreve", "id", C_ProgettoRendiconto)

        ' The administrative-site combo and its label are shown only when UsaSedeAmm returns True.
        If UsaSedeAmm() Then
            Me.BPNField.Visible = True
            Me.BPNLabel1.Visible = True
        Else
            Me.BPNField.Visible = False
            Me.BPNLabel1.Visible = False
        End If

        ' The inner join to ElencoSedi plus GROUP BY lists each state that has at least one site,
        ' and lists it once.
        sql = "SELECT "
        sql = sql & vbCrLf & "Stati.IdStato"
        sql = sql & vbCrLf & ", DescStato "
        sql = sql & vbCrLf & "FROM stati"
        sql = sql & vbCrLf & "INNER JOIN ElencoSedi On Elencosedi.idStato= Stati.IdStato"
        sql = sql & vbCrLf & " GROUP BY "
        sql = sql & vbCrLf & "Stati.IdStato"
        sql = sql & vbCrLf & ", DescStato "
        sql = sql & vbCrLf & " order by descstato"

        CaricaCB(DcStati, sql, "descstato", "idStato")

        DcStati.Text = CaricaValore("Stati", "DescStato", "idStato", C_Stato)

        TraduciFormBustePagaHQCorr()
        On Error Resume Next

        ' Layout and balance run only after every combo and field has been filled.
        BPNRidimensiona()
        BPNCalcola_balance()
        C_ContoPr = F_ContoPr()
        Me.BPNData.Focus()
        Exit Sub
        MsgBox(Err.Description)
        SalvaInTxtComando(sql)
        Resume Next
    End Sub

    Private Sub BustePagaHQCorr_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

    ''' <summary>
    ''' Example: with the form 600 high, the grid top at 100 and the panel 80 high, the grid gets
    ''' 600-100-55-80 = 365. The panel then starts at 100+365+12 = 477.
    ''' </summary>
    Private Sub BustePagaHQ_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Resize
        On Error Resume Next

        DGBustaPaga.Width = Me.Width - 25
        DGBustaPaga.Height = Me.Height - DGBustaPaga.Top - 55 - BPNPanel1.Height
        BPNLabel21.Width = Me.Width
        ' Only X, Y and Width are specified, so SetBounds keeps the label's and panel's current
        ' height.
        BPNLabel21.SetBounds(0, 0, Me.Width, 0, BoundsSpecified.X Or BoundsSpecified.Y Or BoundsSpecified.Width)
        Dim newTop As Integer
        newTop = DGBustaPaga.Top + DGBustaPaga.Height + 12
        BPNPanel1.SetBounds(12, newTop, DGBustaPaga.Width, 0, BoundsSpecified.X Or BoundsSpecified.Y Or BoundsSpecified.Width)
        newTop = DGBustaPaga.Top + DGBustaPaga.Height + 12 + BPNPanel1.Height
    End Sub

    Private Sub BustePagaHQ_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        On Error Resume Next

        ' These updates touch every row of Partitadoppia, not only the rows this form edited.
        ' Nulls are set to 0 first; then definito values of -1 become 1.
        sql = "Update Partitadoppia set Correzione = 0 where Correzione IS NULL"
        cn.Execute(sql)

        sql = "Update Partitadoppia set Spunta = 0 where Spunta IS NULL"
        cn.Execute(sql)

        sql = "Update Partitadoppia set ReportLocked = 0 where ReportLocked IS NULL"
        cn.Execute(sql)

        sql = "Update Partitadoppia set definito = 0 where definito IS NULL"
        cn.Execute(sql)

        sql = "Update Partitadoppia set definito = 1 where definito = -1"
        cn.Execute(sql)

        ' The shared ripartition state is cleared before Back_Form runs.
        N_transizioneRipartita = 0
        Sede_PassaggioRipartita = 0
        Back_Form()
    End Sub

End Class
