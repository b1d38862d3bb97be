' Sets up and maintains the I_PD form: it hides tab pages by site, lazily initialises tab page 20,
' refills contact combo boxes on activation, and lays out controls on resize. Load runs first: it
' reads the period dates, removes tab pages according to the AbilitaTabs table and the global
' site, resets the form and shows the last number. Tab page 20 is filled only on its first entry,
' gated by TP20Done, and the reset button clears that flag to force a full reload. Activated
' checks a series of Ripeti flags, clearing each one before reloading its combo, so one pending
' request causes one reload. The shared sql string, the rrcd0 recordset and the cn connection are
' reused by these handlers in turn.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Friend Class I_PD
  Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The first entry does the full setup; later entries only call ViewTabPage20, so the combo
    ''' lists are not queried again until TP20Done is cleared.
    ''' </summary>
    Private Sub TabPage20_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabPage20.Enter
        ' With Resume Next, a failing step such as an empty query result is skipped and setup goes
        ' on with the next line.
        On Error Resume Next
        If TP20Done = False Then
            TP20Done = True
            PD_ContoBanca = 0
            PD_Ccassa = 0
            ' Under Option Strict Off the number 0 becomes the text "0", so the number field shows
            ' 0 even after the reset button blanks it.
            INC_NrPn.Text = 0
        Else
            ViewTabPage20()
            Exit Sub
        End If
        On Error Resume Next
        ' The administrative-site combo and its label are shown only when UsaSedeAmm returns True;
        ' the combo is still filled below in both cases.
        If UsaSedeAmm() = True Then
            INC_DcSedeAmm.Visible = True
            INC_Label24.Visible = True
        Else
            INC_DcSedeAmm.Visible = False
            INC_Label24.Visible = False
        End If

        ' Accounts are loaded and the AVC fields reset before the combos are filled, and
        ' ViewTabPage20 runs only after every combo has its rows.
        INC_Carica_Conti()
        AVCAzzera()
        ' Only open projects are listed: those with chiuso = 0 or with no value. Each item shows
        ' TitoloBreve and carries id as its value.
        CaricaValoriControlli.CaricaCB(INC_DcProgetto, "SELECT ID,titolobreve, Description, Type, Number FROM progetti  where chiuso=0 or chiuso is null   ORDER BY Titolobreve", "TitoloBreve", "id")
        ' Both site combos get the same list of sites ordered by city, showing Città and keeping
        ' idsede as the value.
        CaricaValoriControlli.CaricaCB(INC_DcSedeAmm, "Select * FROM elencosedi order by città", "Città", "idsede")
        CaricaValoriControlli.CaricaCB(INC_DcSede, "Select * FROM elencosedi order by città", "Città", "idsede")
        ' The currency query comes from StringaDcValute and passes through the shared sql
        ' variable.
        sql = StringaDcValute()
        CaricaValoriControlli.CaricaCB(Inc_DCValuta, sql, "descrizione", "id")
        ViewTabPage20()
        ' The date defaults to today only when IsNt reports the field as missing, so a date
        ' already typed is kept.
        If IsNt(INC_IdDate.Text) = True Then INC_IdDate.Text = Today
        INC_IdDate.Focus()
        Cursor = System.Windows.Forms.Cursors.Default
    End Sub
    ''' <summary>
    ''' Resets the tab 20 values, clears TP20Done and calls the Enter handler directly, so the full
    ''' first-entry setup runs again.
    ''' </summary>
    Private Sub CmdClean20_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdClean20.Click
        On Error Resume Next
        Cursor = System.Windows.Forms.Cursors.Default
        PD_Val = 0
        PD_ProgR = 0
        PD_SedeCom = 0
        PD_SedeAmm = 0

        ' With a global site above 1 the administrative site defaults to it; at site 1, the value
        ' tested as HQ elsewhere in this form, it stays 0.
        If Id_SedeGlobale > 1 Then PD_SedeAmm = Id_SedeGlobale

        INC_IdDate.Text = ""
        ' The amount is reset to "0,00", with a comma as the decimal separator.
        INC_GrossBirr.Text = "0,00"
        INC_NrPn.Text = ""
        ' This has to come before the call below; otherwise the Enter handler would take its
        ' refresh-only branch.
        TP20Done = False
        ' The Enter handler then sets the number field back to 0, and sets the date to today if
        ' IsNt treats the blank text as missing.
        TabPage20_Enter(Me, eventArgs)
        INC_IdDate.Focus()
    End Sub

    ''' <summary>
    ''' Runs each time the form is activated. Each pending reload is guarded by a flag that is
    ''' cleared first, so coming back to the form reloads a list only once.
    ''' </summary>
    Private Sub I_PD_Activated( sender As Object,  e As System.EventArgs) Handles Me.Activated
        ' This block also clears Ripeti, so the general contact reload that follows is skipped
        ' during the same activation.
        If RipetiBpl = True Then
            RipetiBpl = False
            Ripeti = False
            BPLControlliPersonalizzati()
        End If


        ' "NOT Chiuso = 1" also drops rows where Chiuso is NULL, because in SQL that comparison is
        ' unknown and not true.
        If Ripeti = True Then
            Ripeti = False
            ' Once set, Resume Next stays in force for the rest of this handler, so errors in
            ' every later block are also skipped.
            On Error Resume Next
            CaricaValoriControlli.CaricaCB2(DcContatti, "SELECT  IdContatto, NomeSocietà + ' ' + Badge as nomesocietà FROM contatti WHERE NOT Chiuso = 1 ORDER BY NomeSocietà + ' ' + Badge", "nomesocietà", "idcontatto")
            DcContatti.Focus()
        End If

        If RipetiIPD = True Then
            RipetiIPD = False
            On Error Resume Next
            ' Only contacts of anagrafica type 8 that are not closed are listed.
            CaricaValoriControlli.CaricaCB(IDPDcContatto, "SELECT  IdContatto, NomeSocietà FROM contatti where idtipoanagrafica = 8 AND NOT Chiuso = 1 ORDER BY NomeSocietà", "nomesocietà", "idcontatto")
            IDPDcContatto.Focus()
        End If

        If RipetiAE = True Then
            RipetiAE = False
            On Error Resume Next
            CaricaValoriControlli.CaricaCB(AEDcContatti, "SELECT  IdContatto, NomeSocietà FROM contatti WHERE NOT Chiuso = 1 ORDER BY NomeSocietà", "nomesocietà", "idcontatto")
            AEDcContatti.Focus()
        End If

        If RipetiSA = True Then
            RipetiSA = False
            ' The creditor list has no WHERE clause, so closed contacts are included; each name is
            ' shown with its badge.
            sql = "SELECT  "
            sql = sql & vbCrLf & " IdContatto, "
            sql = sql & vbCrLf & " NomeSocietà + ' ' + Badge as NomeSocieta "
            sql = sql & vbCrLf & " FROM contatti "
            sql = sql & vbCrLf & " ORDER BY NomeSocietà  + ' ' + Badge"
            CaricaValoriControlli.CaricaCB(SADCCreditore, sql, "NomeSocieta", "IdContatto")
            SADCCreditore.Focus()
        End If

        If RipetiSCD = True Then
            RipetiSCD = False
            sql = "SELECT  "
            sql = sql & vbCrLf & " IdContatto, "
            sql = sql & vbCrLf & " NomeSocietà + ' ' + Badge as nomesocietà "
            sql = sql & vbCrLf & " FROM contatti "
            sql = sql & vbCrLf & " where "
            ' The list is narrowed to the text already typed into the combo, matched anywhere in
            ' the name, in the badge, or in the name and badge joined. Text such as "Rossi 12"
            ' that crosses the boundary matches only through the third clause.
            sql = sql & vbCrLf & " nomesocietà like '%" & Controlla_Likestringa(ScdDcContatto2.Text) & "%' "
            sql = sql & vbCrLf & " or badge like '%" & Controlla_Likestringa(ScdDcContatto2.Text) & "%' "
            sql = sql & vbCrLf & " or NomeSocietà + ' ' + Badge like '%" & Controlla_Likestringa(ScdDcContatto2.Text) & "%' "
            sql = sql & vbCrLf & " ORDER BY NomeSocietà  + ' ' + Badge"
            CaricaValoriControlli.CaricaCB(ScdDcContatto2, sql, "nomesocietà", "idcontatto")
            ScdDcContatto2.Focus()
        End If

        If RipetiSI = True Then
            RipetiSI = False
            sql = "SELECT  "
            sql = sql & vbCrLf & " IdContatto, "
            sql = sql & vbCrLf & " NomeSocietà + ' ' + Badge as NomeSocieta "
            sql = sql & vbCrLf & " FROM contatti "
            sql = sql & vbCrLf & " where "
            ' Same filtered search as above, driven by the text in SIDcContatto.
            sql = sql & vbCrLf & " nomesocietà like '%" & Controlla_Likestringa(SIDcContatto.Text) & "%' "
            sql = sql & vbCrLf & " or badge like '%" & Controlla_Likestringa(SIDcContatto.Text) & "%' "
            sql = sql & vbCrLf & " or NomeSocietà + ' ' + Badge like '%" & Controlla_Likestringa(SIDcContatto.Text) & "%' "

            sql = sql & vbCrLf & " ORDER BY NomeSocietà  + ' ' + Badge"
            CaricaValoriControlli.CaricaCB(SIDcContatto, sql, "NomeSocieta", "IdContatto")
            SIDcContatto.Focus()
        End If

        If RipetiICP = True Then
            RipetiICP = False
            sql = "SELECT  "
            sql = sql & vbCrLf & " IdContatto, "
            sql = sql & vbCrLf & " NomeSocietà + ' ' + Badge as nomesocietà "
            sql = sql & vbCrLf & " FROM contatti "
            sql = sql & vbCrLf & " ORDER BY NomeSocietà  + ' ' + Badge"
            CaricaValoriControlli.CaricaCB(ICPDcContatto, sql, "nomesocietà", "idcontatto")
            ICPDcContatto.Focus()
        End If

        ' Lists contacts of types 3, 4, 5 and 19, ordered by name and then by type, so several
        ' entries with the same name stay together.
        If RipetiBp = True Then
            RipetiBp = False
            sql = "SELECT  "
            sql = sql & vbCrLf & " IdContatto, "
            sql = sql & vbCrLf & " NomeSocietà, "
            sql = sql & vbCrLf & " IdTipoAnagrafica "
            sql = sql & vbCrLf & " FROM "
            sql = sql & vbCrLf & " contatti "
            sql = sql & vbCrLf & " Where "
            sql = sql & vbCrLf & " IdTipoAnagrafica = 3 "
            sql = sql & vbCrLf & " Or IdTipoAnagrafica = 4  "
            sql = sql & vbCrLf & " Or IdTipoAnagrafica = 5  "
            sql = sql & vbCrLf & " Or IdTipoAnagrafica = 19  "
            sql = sql & vbCrLf & " ORDER BY NomeSocietà, IdTipoAnagrafica"
            CaricaValoriControlli.CaricaCB(BPDcContatto, sql, "nomesocietà", "idcontatto")
            BPDcContatto.Focus()
        End If

        ' Same as the list above but without type 4.
        If RipetiRA = True Then
            RipetiRA = False
            sql = "SELECT  "
            sql = sql & vbCrLf & " IdContatto, "
            sql = sql & vbCrLf & " NomeSocietà, "
            sql = sql & vbCrLf & " IdTipoAnagrafica "
            sql = sql & vbCrLf & " From "
            sql = sql & vbCrLf & " contatti "
            sql = sql & vbCrLf & " Where "
            sql = sql & vbCrLf & " IdTipoAnagrafica = 3 "
            sql = sql & vbCrLf & " Or IdTipoAnagrafica = 5  Or IdTipoAnagrafica = 19 "
            sql = sql & vbCrLf & " ORDER BY NomeSocietà, IdTipoAnagrafica"
            CaricaValoriControlli.CaricaCB(RADcContatti, sql, "nomesocietà", "idcontatto")
            RADcContatti.Focus()
        End If

        If RipetiRAL = True Then
            RipetiRAL = False
            sql = "SELECT  "
            sql = sql & vbCrLf & " IdContatto, "
            ' The city is placed between name and badge in the displayed text. The parentheses
            ' keep the type filter together as one condition.
            sql = sql & vbCrLf & " NomeSocietà + ' ' + Città + ' ' + Badge as nomesocietà "
            sql = sql & vbCrLf & " FROM contatti "
            sql = sql & vbCrLf & " Where "
            sql = sql & vbCrLf & " (IdTipoAnagrafica = 2 OR IdTipoAnagrafica = 3 "
            sql = sql & vbCrLf & " Or IdTipoAnagrafica = 5  Or IdTipoAnagrafica = 10 Or IdTipoAnagrafica = 19) "
            sql = sql & vbCrLf & " ORDER BY NomeSocietà  + ' ' +Città + ' ' + Badge"
            On Error Resume Next
            CaricaValoriControlli.CaricaCB(RALDcContatto, sql, "nomesocietà", "idcontatto")
            RALDcContatto.Focus()
        End If

        If RipetiBpl = True Then
            RipetiBpl = False
            ' Only type 7 contacts are listed, ordered by name plus badge and then by city.
            CaricaValoriControlli.CaricaCB(BPLDcContatti, "SELECT IdContatto, NomeSocietà +' '+Badge as NomeSocietà, Città FROM contatti WHERE IdTipoAnagrafica =7 ORDER BY NomeSocietà +' '+Badge, Città", "nomesocietà", "idcontatto")
            BPLDcContatti.Focus()
        End If

        If RipetiTRP = True Then
            RipetiTRP = False
            sql = "SELECT  "
            sql = sql & vbCrLf & " IdContatto, "
            sql = sql & vbCrLf & " NomeSocietà + ' ' + Badge as nomesocietà "
            sql = sql & vbCrLf & " FROM contatti "
            sql = sql & vbCrLf & " ORDER BY NomeSocietà  + ' ' + Badge"
            CaricaValoriControlli.CaricaCB(TRPDcContatto, sql, "nomesocietà", "idcontatto")
            TRPDcContatto.Focus()
        End If

        ' Repeats the tab filtering done in Load. The selected language column is chosen by the
        ' client language, with IT for any code other than ES, PO, FR or EN; only TabName is read
        ' from it.
        If RipetiTABS = True Then
            RipetiTABS = False
            sql = "Select "
            Select Case Id_LinguaClient
                Case "ES"
                    sql = sql & vbNewLine & "ES"
                Case "PO"
                    sql = sql & vbNewLine & "PO"
                Case "FR"
                    sql = sql & vbNewLine & "FR"
                Case "EN"
                    sql = sql & vbNewLine & "EN"
                Case Else
                    sql = sql & vbNewLine & "IT"
            End Select
            sql = sql & vbNewLine & ", Nform"
            sql = sql & vbNewLine & ", TabName"
            sql = sql & vbNewLine & ", HQ"
            sql = sql & vbNewLine & ", Loco"
            sql = sql & vbNewLine & "From AbilitaTabs"
            sql = sql & vbNewLine & "WHERE Nform='I_PD'"
            sql = sql & vbNewLine & "AND "
            ' At site 1 the HQ column decides and at any other site the Loco column does; each row
            ' with a 0 there names a tab page to remove. For example, at site 3 a row with Loco =
            ' 0 and TabName "TabPage5" removes TabPage5.
            If Id_SedeGlobale = 1 Then
                sql = sql & vbCrLf & "  HQ =0"
            Else
                sql = sql & vbCrLf & "  Loco =0"
            End If
            ' rrcd0 is a shared recordset, so it is closed once the loop ends, leaving it ready
            ' for the next Open.
            rrcd0.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            Do While Not rrcd0.EOF
                Dim ViewTab As String
                ViewTab = rrcd0.Fields("TabName").Value
                With TabControl2
                    ' Tab pages are looked up by their key, which is the TabName value stored in
                    ' the table.
                    .TabPages.Remove(.TabPages.Item(ViewTab))
                End With
                rrcd0.MoveNext()
            Loop
            rrcd0.Close()
        End If

        ' Refills both payslip combos and then puts back the names for the stored ids PD_Contatto
        ' and BP24_Creditore, so the current choice stays visible after the reload.
        If BP24_Ripeti = True Then
            BP24_Ripeti = False
            On Error Resume Next
            sql = "SELECT  "
            sql = sql & vbNewLine & "IdContatto"
            sql = sql & vbNewLine & ", NomeSocietà + ' ' + Badge as nomesocietà "
            sql = sql & vbNewLine & "From "
            sql = sql & vbNewLine & "contatti "
            ' Only types 4, 5, 19 and 20 are offered as employees.
            sql = sql & vbNewLine & "WHERE IdTipoAnagrafica = 4 OR IdTipoAnagrafica = 5 OR IdTipoAnagrafica = 19 OR IdTipoAnagrafica = 20"
            sql = sql & vbNewLine & "ORDER BY NomeSocietà + ' ' + Badge"
            CaricaValoriControlli.CaricaCB2(BP24Dipendente, sql, "nomesocietà", "idcontatto")

            ' Creditors exclude type 7 and closed contacts.
            CaricaValoriControlli.CaricaCB2(BP24_DcCreditore, "SELECT  IdContatto, NomeSocietà + ' ' + Badge as nomesocietà From contatti WHERE NOT IdTipoAnagrafica = 7 AND NOT Chiuso = 1 ORDER BY NomeSocietà + ' ' + Badge", "nomesocietà", "idcontatto")

            ' CaricaValore looks up the name plus badge of the contact whose idcontatto equals the
            ' stored id.
            BP24Dipendente.Text = CaricaValore("contatti", "NomeSocietà + ' ' + Badge", "idcontatto", PD_Contatto)

            BP24_DcCreditore.Text = CaricaValore("contatti", "NomeSocietà + ' ' + Badge", "idcontatto", BP24_Creditore)
        End If
    End Sub

    ''' <summary>
    ''' Stretches and recentres controls from the form size using fixed pixel margins. In each
    ''' SetBounds call only X, Y and Width are specified, so the height argument of 0 is ignored and
    ''' the heights are kept.
    ''' </summary>
    Private Sub I_PD_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Resize
        On Error Resume Next

        Label21.Width = Me.Width
        ' Label21 is pinned to the top-left corner and spans the full form width.
        Label21.SetBounds(0, 0, Me.Width, 0, Windows.Forms.BoundsSpecified.X Or Windows.Forms.BoundsSpecified.Y Or Windows.Forms.BoundsSpecified.Width)

        TabControl2.Width = Me.Width - 25
        TabControl2.Height = Me.Height - TabControl2.Top - 25

        Label35.Width = Me.Width
        Label35.SetBounds(0, 0, Me.Width, 0, Windows.Forms.BoundsSpecified.X Or Windows.Forms.BoundsSpecified.Y Or Windows.Forms.BoundsSpecified.Width)

        GroupBox12.Width = Me.Width - 50
        GroupBox12.Height = TabControl2.Height - 90
        Dim gg As Integer = GroupBox12.Top + 11
        GroupBox12.SetBounds(1, gg, GroupBox12.Width, 0, Windows.Forms.BoundsSpecified.X Or Windows.Forms.BoundsSpecified.Y Or Windows.Forms.BoundsSpecified.Width)

        DataGrid2.Width = GroupBox12.Width - 25
        ' The grid leaves 110 px plus the panel height, and the panel is then placed 11 px below
        ' the grid. Example: tab height 600, grid top 40, panel height 50 gives a grid height of
        ' 600 − 40 − 110 − 50 = 400 and a panel top of 40 + 400 + 11 = 451.
        DataGrid2.Height = TabControl2.Height - DataGrid2.Top - 110 - Panel1.Height
        gg = DataGrid2.Top + DataGrid2.Height + 11
        Panel1.SetBounds(12, gg, Panel1.Width, 0, Windows.Forms.BoundsSpecified.X Or Windows.Forms.BoundsSpecified.Y Or Windows.Forms.BoundsSpecified.Width)

        GroupBox15.Width = Me.Width - 50
        GroupBox15.Height = TabControl2.Height - 90
        gg = GroupBox15.Top + 11
        GroupBox15.SetBounds(1, gg, GroupBox15.Width, 0, Windows.Forms.BoundsSpecified.X Or Windows.Forms.BoundsSpecified.Y Or Windows.Forms.BoundsSpecified.Width)

        BP24Label21.Width = TabControl2.Width
        BP24Label21.SetBounds(0, 0, TabControl2.Width, 0, Windows.Forms.BoundsSpecified.X Or Windows.Forms.BoundsSpecified.Y Or Windows.Forms.BoundsSpecified.Width)

        BP24_DGBustaPaga.Width = GroupBox15.Width - 25
        ' Same stacking of grid and panel as above, for the payslip page.
        BP24_DGBustaPaga.Height = TabControl2.Height - BP24_DGBustaPaga.Top - 110 - BP24Panel1.Height
        gg = BP24_DGBustaPaga.Top + BP24_DGBustaPaga.Height + 11
        BP24Panel1.SetBounds(12, gg, BP24Panel1.Width, 0, Windows.Forms.BoundsSpecified.X Or Windows.Forms.BoundsSpecified.Y Or Windows.Forms.BoundsSpecified.Width)


        BPLabel36.Width = TabControl2.Width
        BPLabel36.SetBounds(0, 0, TabControl2.Width, 0, Windows.Forms.BoundsSpecified.X Or Windows.Forms.BoundsSpecified.Y Or Windows.Forms.BoundsSpecified.Width)


        ' BPFrame1 gets the vertical space left over after the label, GroupBox16, BPFrame2,
        ' GroupBox17 and a 70 px margin.
        BPFrame1.Height = TabControl2.Height - BPLabel36.Height - GroupBox16.Height - BPFrame2.Height - GroupBox17.Height - 70

        ' The grid width is worked out from the tab width first, and the frame width is then
        ' derived from it. Reversing the order would size the frame from the old grid width.
        BPDataGrid1.Width = (TabControl2.Width - BPDataGrid1.Location.X) - BPFrame1.Location.X - 20

        BPDataGrid1.Height = BPFrame1.Height - BPDataGrid1.Top - 20

        BPFrame1.Width = BPDataGrid1.Width + BPDataGrid1.Location.X - 20

        If Not BPFrame1.Width >= GroupBox16.Width Then GroupBox16.Width = GroupBox16.Width

        ' If the grid would still stick out of its frame, it is shrunk to fit inside with a 10 px
        ' margin.
        If Not BPDataGrid1.Width <= BPFrame1.Width Then BPDataGrid1.Width = BPFrame1.Width - BPDataGrid1.Location.X - 10

        Dim GG2 As Integer = BPFrame2.Location.X
        ' BPFrame2 and then GroupBox17 are stacked below BPFrame1 at BPFrame2's current X, so they
        ' follow its new height.
        gg = BPLabel36.Height + GroupBox16.Height + BPFrame1.Height + 5
        BPFrame2.SetBounds(GG2, gg, BPFrame2.Width, 0, Windows.Forms.BoundsSpecified.X Or Windows.Forms.BoundsSpecified.Y Or Windows.Forms.BoundsSpecified.Width)


        gg = BPLabel36.Height + GroupBox16.Height + BPFrame1.Height + BPFrame2.Height + 5
        GroupBox17.SetBounds(GG2, gg, GroupBox17.Width, 0, Windows.Forms.BoundsSpecified.X Or Windows.Forms.BoundsSpecified.Y Or Windows.Forms.BoundsSpecified.Width)

        ' Centres the group horizontally within the tab. The "/" division gives a Double that is
        ' rounded on assignment to Integer, with halves going to the even number: a tab width of
        ' 1000 and a group width of 601 give 199.5, which becomes 200.
        Dim Gh5 As Integer = (TabControl2.Width - GroupBox4.Width) / 2
        Dim Gv5 As Integer = GroupBox4.Top
        GroupBox4.SetBounds(Gh5, Gv5, GroupBox4.Width, 0, Windows.Forms.BoundsSpecified.X Or Windows.Forms.BoundsSpecified.Y Or Windows.Forms.BoundsSpecified.Width)

        Dim Gh6 As Integer = (TabControl2.Width - GroupBox3.Width) / 2
        Dim Gv6 As Integer = GroupBox3.Top
        GroupBox3.SetBounds(Gh6, Gv6, GroupBox3.Width, 0, Windows.Forms.BoundsSpecified.X Or Windows.Forms.BoundsSpecified.Y Or Windows.Forms.BoundsSpecified.Width)

        Gh5 = (TabControl2.Width - GroupBox5.Width) / 2
        Gv5 = GroupBox5.Top
        GroupBox5.SetBounds(Gh5, Gv5, GroupBox5.Width, 0, Windows.Forms.BoundsSpecified.X Or Windows.Forms.BoundsSpecified.Y Or Windows.Forms.BoundsSpecified.Width)

        Dim Gh7 As Integer = (TabControl2.Width - GroupBox6.Width) / 2
        Dim Gv7 As Integer = GroupBox6.Top
        GroupBox6.SetBounds(Gh7, Gv7, GroupBox6.Width, 0, Windows.Forms.BoundsSpecified.X Or Windows.Forms.BoundsSpecified.Y Or Windows.Forms.BoundsSpecified.Width)

        Dim Gh8 As Integer = (TabControl2.Width - GroupBox7.Width) / 2
        Dim Gv8 As Integer = GroupBox7.Top
        GroupBox7.SetBounds(Gh8, Gv8, GroupBox7.Width, 0, Windows.Forms.BoundsSpecified.X Or Windows.Forms.BoundsSpecified.Y Or Windows.Forms.BoundsSpecified.Width)

        Dim Gh9 As Integer = (TabControl2.Width - GroupBox8.Width) / 2
        Dim Gv9 As Integer = GroupBox8.Top
        GroupBox8.SetBounds(Gh9, Gv9, GroupBox8.Width, 0, Windows.Forms.BoundsSpecified.X Or Windows.Forms.BoundsSpecified.Y Or Windows.Forms.BoundsSpecified.Width)

        Dim Gh10 As Integer = (TabControl2.Width - BPLGroupBox1.Width) / 2
        Dim Gv10 As Integer = BPLGroupBox1.Top
        BPLGroupBox1.SetBounds(Gh10, Gv10, BPLGroupBox1.Width, 0, Windows.Forms.BoundsSpecified.X Or Windows.Forms.BoundsSpecified.Y Or Windows.Forms.BoundsSpecified.Width)


        ' Panels are centred the same way as the group boxes.
        Dim Gh11 As Integer = (TabControl2.Width - Panel2.Width) / 2
        Dim Gv11 As Integer = Panel2.Top
        Panel2.SetBounds(Gh11, Gv11, Panel2.Width, 0, Windows.Forms.BoundsSpecified.X Or Windows.Forms.BoundsSpecified.Y Or Windows.Forms.BoundsSpecified.Width)

        Dim Gh12 As Integer = (TabControl2.Width - Panel3.Width) / 2
        Dim Gv12 As Integer = Panel3.Top
        Panel3.SetBounds(Gh12, Gv12, Panel3.Width, 0, Windows.Forms.BoundsSpecified.X Or Windows.Forms.BoundsSpecified.Y Or Windows.Forms.BoundsSpecified.Width)


        Dim Gh13 As Integer = (TabControl2.Width - GroupBox10.Width) / 2
        Dim Gv13 As Integer = GroupBox10.Top
        GroupBox10.SetBounds(Gh13, Gv13, GroupBox10.Width, 0, Windows.Forms.BoundsSpecified.X Or Windows.Forms.BoundsSpecified.Y Or Windows.Forms.BoundsSpecified.Width)

        Dim Gh14 As Integer = (TabControl2.Width - GroupBox11.Width) / 2
        Dim Gv14 As Integer = GroupBox11.Top
        GroupBox11.SetBounds(Gh14, Gv14, GroupBox11.Width, 0, Windows.Forms.BoundsSpecified.X Or Windows.Forms.BoundsSpecified.Y Or Windows.Forms.BoundsSpecified.Width)

        Dim Gh15 As Integer = (TabControl2.Width - GroupBox13.Width) / 2
        Dim Gv15 As Integer = GroupBox13.Top
        GroupBox13.SetBounds(Gh15, Gv15, GroupBox13.Width, 0, Windows.Forms.BoundsSpecified.X Or Windows.Forms.BoundsSpecified.Y Or Windows.Forms.BoundsSpecified.Width)


    End Sub
    ''' <summary>
    ''' Reads the period dates, removes TabPage10 in every case, then removes the tab pages that
    ''' AbilitaTabs disables for this site, before resetting the fields and showing the last number.
    ''' </summary>
    Private Sub I_PD_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ' Any failing statement jumps to ErrGest, which shows the message, saves the current sql
        ' text and resumes at the next statement, so loading goes on after an error.
        On Error GoTo ErrGest
        Id_DataEsercizio = F_DataEsercizio()
        Id_DataBilancio = F_DataBilancio()
        With TabControl2
            .TabPages.Remove(.TabPages.Item("TabPage10"))
        End With

        sql = "Select "
        Select Case Id_LinguaClient
            Case "ES"
                sql = sql & vbNewLine & "ES"
            Case "PO"
                sql = sql & vbNewLine & "PO"
            Case "FR"
                sql = sql & vbNewLine & "FR"
            Case "EN"
                sql = sql & vbNewLine & "EN"
            Case Else
                sql = sql & vbNewLine & "IT"
        End Select
        sql = sql & vbNewLine & ", Nform"
        sql = sql & vbNewLine & ", TabName"
        sql = sql & vbNewLine & ", HQ"
        sql = sql & vbNewLine & ", Loco"
        sql = sql & vbNewLine & "From AbilitaTabs"
        sql = sql & vbNewLine & "WHERE Nform='I_PD'"
        sql = sql & vbNewLine & "AND "
        If Id_SedeGlobale = 1 Then
            sql = sql & vbCrLf & "  HQ =0"
        Else
            sql = sql & vbCrLf & "  Loco =0"
        End If
        ' The recordset is closed after the loop so that Activated can reopen the shared rrcd0
        ' later.
        rrcd0.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        Do While Not rrcd0.EOF
            Dim ViewTab As String
            ViewTab = rrcd0.Fields("TabName").Value
            With TabControl2
                .TabPages.Remove(.TabPages.Item(ViewTab))
            End With
            rrcd0.MoveNext()
        Loop
        rrcd0.Close()

        ' The form is reset only after the tab set has been trimmed.
        I_PDAzzera()
        LastNrPn.Text = F_lastPn()
        Exit Sub
ErrGest:
        MsgBox(Err.Description)
        ' The saved text is whatever the sql variable last held, which may be a query from a step
        ' that did not cause this error.
        SalvaInTxtComando(sql)
        Resume Next
    End Sub
End Class
