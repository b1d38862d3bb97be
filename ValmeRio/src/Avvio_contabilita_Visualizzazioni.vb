''' <summary>
''' Acts as a menu of accounting views. Each button loads one named form through TreatForms.LoadForm
''' and then hides this menu, while closing it triggers Back_Form. State is shared with the other
''' forms through module-level variables such as Id_Progetto, Id_conto and Id_Fornitore, which this
''' form zeroes on Load, on every activation and, for some, before opening the bookkeeping filter.
''' Each activation also re-applies the captions in the client language and recenters the title. The
''' fund-traceability button first tries to create a helper table before opening its view.
''' </summary>
Friend Class Avvio_contabilita_Visualizzazioni
    Dim C_Fornitore As Double
    Dim adesso1 As Date
    Dim adesso2 As Date
    Private Sub Command11_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command11.Click

        Call TreatForms.LoadForm("movimenti_Ripartizione2", True)
        Me.Hide()
    End Sub



    Private Sub Command14_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command14.Click
        ' The busy cursor covers the load of the filter form and is restored only after this menu
        ' is hidden.
        Me.Cursor = System.Windows.Forms.Cursors.AppStarting
        ' Project, account and supplier selections are cleared so the filter form starts from zero
        ' values rather than from a previous choice.
        Id_conto = 0
        Id_Progetto = 0
        Id_Fornitore = 0
        Call TreatForms.LoadForm("MovimentiFiltri_Pd", True)
        Me.Hide()
        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub


    Private Sub Command18_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command18.Click
        Me.Close()
    End Sub

    Private Sub Command20_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        Call TreatForms.LoadForm("Find_error_Badge", True)
        Me.Hide()
    End Sub



    Private Sub Command26_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command26.Click
        ' With errors resumed, a failing Create Table is ignored, for example when the table
        ' already exists on a second click, and MovimentiFondi still opens.
        On Error Resume Next


        ' The table has an identity key and a required account id, built line by line with CRLF
        ' separators before being passed to EseguiSqlComm.
        sql = "Create Table [TabellaContiUtiliFlag] ("
        sql = sql & vbCrLf & " [Id] int not NULL Identity(1,1),"
        sql = sql & vbCrLf & " [IdConto] Int not NULL"
        sql = sql & vbCrLf & " )"
        Call EseguiSqlComm(sql)

        Call TreatForms.LoadForm("MovimentiFondi", True)
        Me.Hide()

    End Sub

    Private Sub Command27_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command27.Click

        Call TreatForms.LoadForm("VisualizzaBustePaga", True)
        Me.Hide()
    End Sub


    Private Sub Command28_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command28.Click

        Call TreatForms.LoadForm("VisualizzaAcquisti", True)
        Me.Hide()
    End Sub

    Private Sub Command29_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command29.Click
        Me.Cursor = System.Windows.Forms.Cursors.AppStarting
        Call TreatForms.LoadForm("VisualizzaSaldiOneriNR", True)
        ' Here the cursor is restored before the menu hides, the reverse of the order in
        ' Command14.
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Hide()
    End Sub

    Private Sub Command8_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command8.Click


        Call TreatForms.LoadForm("movimenti_mastri_trasf", True)
        Me.Hide()

    End Sub


    ''' <summary>
    ''' Activated fires each time this menu comes back to the front, for example after a hidden
    ''' child form returns to it, so the reset below runs on every return and not just once.
    ''' </summary>
    Private Sub MascheraAttivata(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Activated
        On Error Resume Next

        ' Captions and title position are refreshed first, so a language change in Id_LinguaClient
        ' shows up on the next activation.
        Call TraduciFormAvvio_contabilita_visualizzazioni()


        ' These shared ids are zeroed so that choices made in a previously opened view do not leak
        ' into the next one.
        Id_Scelta = 0
        Id_Progetto = 0
        Id_conto = 0
        Id_sede = 0
        Id_SedeAmm = 0
        Id_SedeComp = 0
        C_SedeCompetenza = 0

        Id_Valuta = 0
        Id_Fornitore = 0
        Id_Contatto = 0
        F_sede = 0

        N_Badge = ""
        ' The accounting mode is forced back to this value on every activation.
        NomeContabilità = "Partitadoppia"

    End Sub

    Private Sub Avvio_contabilita_Visualizzazioni_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        Id_Progetto = 0
        C_SedeCompetenza = 0
        Id_sede = 0
        ' The company name is shown from the shared Nome_Azienda value set elsewhere.
        Text2.Text = Nome_Azienda

        ' Runs once per form load, unlike the resets in MascheraAttivata, which repeat on every
        ' activation.
        Call E_UpdateDataFattura()


    End Sub

    Private Sub Avvio_contabilita_Visualizzazioni_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        ' Closing this menu, whether through Command18 or otherwise, always hands control to
        ' Back_Form.
        Call Back_Form()
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Call TreatForms.LoadForm("movimentiBadge_filtra", True)
        Me.Hide()
    End Sub

    Private Sub TraduciFormAvvio_contabilita_visualizzazioni()

        ' The title is centered against the screen working area, not the form: with a
        ' 1920-pixel-wide area and a 400-pixel label, Left becomes 960 - 200 = 760. This line runs
        ' before On Error Resume Next, so an error here is not suppressed.
        Label21.Left = My.Computer.Screen.WorkingArea.Width / 2 - Label21.Width / 2
        On Error Resume Next


        ' Any code other than EN, ES, PO or FR, including an empty one, falls to the Case Else
        ' Italian captions.
        Select Case Id_LinguaClient
            Case "EN"
                Button1.Text = "Records BADGE"
                Command11.Text = "Control Diversions"
                Command14.Text = "Book-Keeping"
                Command26.Text = "Funds traceability"
                Command27.Text = "Payslip"
                Command28.Text = "Purchases Loco"
                Command29.Text = "Expenses not Reported"
                Command8.Text = "Transfers"
                Label21.Text = "View Bookkeeping"
            Case "ES"
                Button1.Text = "Registros BADGE"
                Command11.Text = "Control Costo Asignaciones"
                Command14.Text = "Escrituração"
                Command26.Text = "Trazabilidad de fondos"
                Command27.Text = "Boleta de pago"
                Command28.Text = "Compras Locales"
                Command29.Text = "Gastos no reportados"
                Command8.Text = "Transferencias de divisas"
                Label21.Text = "Ver movimiento Contabel"
            Case "PO"
                Button1.Text = "Movimentos BADGEs"
                Command11.Text = "Controle Custo alocações"
                Command14.Text = "Teneduría de libros"
                Command26.Text = "Rastreabilidade de fundos"
                Command27.Text = "Folha de pagamento"
                Command28.Text = "Compras Local"
                Command29.Text = "Despesas não reportados"
                Command8.Text = "Transferências de divisas"
                Label21.Text = "Ver movimento"
            Case "FR"
                Button1.Text = "Mouvements BADGE"
                Command11.Text = "Contrôle Coût Allocations"
                Command14.Text = "Tenue de livre compte"
                Command26.Text = "Traçabilité des fonds"
                Command27.Text = "Bulletin paie"
                Command28.Text = "Achats Locales"
                Command29.Text = "Dépense pas signalés"
                Command8.Text = "Transferts de devises"
                Label21.Text = "Voir mouvement"
            Case Else
                Button1.Text = "Movimenti BADGE"
                Command11.Text = "Controllo Ripartizioni"
                Command14.Text = "Contabilità"
                Command26.Text = "Tracciabilità Fondi"
                Command27.Text = "Buste Paga"
                Command28.Text = "Acquisti Loco"
                Command29.Text = "Oneri Non Rendicontati"
                Command8.Text = "Trasferimenti valuta"
                Label21.Text = "Visualizzazioni Contabilità"

        End Select

    End Sub

End Class
