' Form code that saves one row into the per-workstation temporary table TempLgg plus NomePc and
' keeps a single balancing row in step with it. Salvataggio validates the account, sites, badge,
' group and dates. It then inserts or edits the row chosen by N_riga, normalises signs and
' rewrites the balancing row, the one whose NumeroTransazione equals NumeroTransazioneStorno, so
' that its amounts mirror the totals of all other rows. SalvataggioStorno validates the origin
' values, creates that balancing row when it does not yet exist, then runs Calcola_balance. Both
' report failure only through the shared Errore flag, and the module-level values they read are
' reset to 0 when the form closes.
Partial Friend Class M_RipartisciCor
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' All ids and counters are held as Double; N_riga chooses between insert and edit in
    ''' Salvataggio, while the values ending in Origine feed SalvataggioStorno.
    ''' </summary>
    Dim N_Origine, N_riga, N_rigaStorno,
        C_Conto, C_IdGruppo, C_Contatto, C_Valuta, C_SedeAmm, C_ContoOrigine, C_IdGruppoOrigine, C_SedeC,
        C_ProgettoRendiconto, C_progettorendicontoOrigine, C_sedeAmmOrigine, C_SedeCompetenzaOrigine As Double

    ''' <summary>
    ''' Each failing check sets Errore, usually focuses the offending control and exits before
    ''' anything is written, so callers must test Errore after calling.
    ''' </summary>
    Private Sub Salvataggio()
        Errore = False
        ' When only the administrative site is missing, it is defaulted from the competence site
        ' and shown in ComboSedeAmm, but Errore is still set and the method exits, so the user
        ' sees the filled value and must save again.
        If IsNt(C_SedeAmm) And Not IsNt(C_SedeC) Then
            Errore = True
            C_SedeAmm = C_SedeC
            ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
            If UsaSedeAmm() Then ComboSedeAmm.Focus()
            Exit Sub
        End If
        If IsNt(C_SedeAmm) Then
            Errore = True
            If UsaSedeAmm() Then
                ComboSedeAmm.Focus()
            Else
                ComboSede.Focus()
            End If
            Exit Sub
        End If
        If IsNt(C_Conto) Then
            Errore = True
            DcBItem.Focus()
            Exit Sub
        End If

        ' For accounts where F_UsaBadge is true, the badge is taken from the selected contact; if
        ' IsNt still holds for N_Badge, the save is refused with a warning.
        If F_UsaBadge(C_Conto) And Not IsNt(C_Contatto) Then
            N_Badge = F_Badge(C_Contatto)
        End If
        If F_UsaBadge(C_Conto) And IsNt(N_Badge) Then
            Errore = True
            MsgBox(S_WarnBadge())
            DataCombo2.Focus()
            Exit Sub
        End If
        If IsNt(DescrizioneOrigine.Text) Then
            Errore = True
            DescrizioneOrigine.Focus()
            Exit Sub
        End If
        If IsNt(C_IdGruppo) Then
            Errore = True
            MsgBox(S_WarnNonCompatibile())
            DcBItem.Focus()
            Exit Sub
        End If
        If Not IsDate(Data.Text) Then Errore = True : Exit Sub
        If Not IsDate(Data_report.Text) Then Errore = True : Exit Sub
        If IsNt(C_Conto) Then
            Errore = True
            MsgBox(S_MancaConto())
            Exit Sub
        End If

        If IsNt(C_SedeC) Then
            Errore = True
            ComboSede.Focus()
            Exit Sub
        End If

        ' For project ids above 10000001 the competence site is replaced by the result of
        ' Sede_progetto, after the check above has already required one.
        If Not IsNt(C_ProgettoRendiconto) And C_ProgettoRendiconto > 10000001 Then
            C_SedeC = Sede_progetto(C_ProgettoRendiconto)
        End If


        'Patch gestione corretta delle date
        If Not ControllaDate(CDate(Data.Text), CDate(Data_report.Text), C_ProgettoRendiconto, Sede_PassaggioRipartita) Then
            MsgBox(S_WrongDate, MsgBoxStyle.Critical)
            Errore = True
            Data.Focus()
            Exit Sub
        End If

        ' An N_riga for which IsNt holds means a new row, with numerotransazione and idsede
        ' starting at 0; otherwise the row with IDTransazione equal to N_riga is opened with a
        ' pessimistic lock and edited.
        If IsNt(N_riga) Then
            TblInput = "Select * from TempLgg" & NomePc & " "
            rrcd1.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            rrcd1.AddNew()
            rrcd1.Fields("numerotransazione").Value = 0
            rrcd1.Fields("idsede").Value = 0
        Else
            TblInput = "Select * from TempLgg" & NomePc & " where IDTransazione=" & CStr(N_riga)

            rrcd1.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            rrcd1.MoveFirst()
        End If
        rrcd1.Fields("idsedeamm").Value = C_SedeAmm
        rrcd1.Fields("idsedecompetenza").Value = C_SedeC

        rrcd1.Fields("dataTransazione").Value = Data.Text

        rrcd1.Fields("idconto").Value = C_Conto
        ' idContatto is always written as 0, and the selected contact goes into idprogettoadmin.
        rrcd1.Fields("idContatto").Value = 0
        rrcd1.Fields("idprogettoadmin").Value = C_Contatto

        ' The account's linked project is used instead of C_ProgettoRendiconto when it is above
        ' 10000001, and idprogetto always gets the linked project.
        Dim D_Conto As Double = rrcd1.Fields("idconto").Value
        If Progetto_Collegato(D_Conto) > 10000001 Then
            rrcd1.Fields("idprogettorendiconto").Value = Progetto_Collegato(D_Conto)
        Else
            rrcd1.Fields("idprogettorendiconto").Value = C_ProgettoRendiconto
        End If
        rrcd1.Fields("idprogetto").Value = Progetto_Collegato(D_Conto)
        rrcd1.Fields("IdValuta").Value = C_Valuta
        ' Currency 1001 fills both the original-currency and the euro columns, while any other
        ' currency leaves the euro columns at 0; amounts are always written to the deposit side
        ' first.
        If C_Valuta = 1001 Then
            'euro
            rrcd1.Fields("importodepositi").Value = FormatNumber(Importo.Text, 2)
            rrcd1.Fields("importoprelievi").Value = 0
            rrcd1.Fields("eurodepositi").Value = FormatNumber(Importo.Text, 2)
            rrcd1.Fields("europrelievi").Value = 0
        Else
            'Altra valuta
            rrcd1.Fields("importodepositi").Value = FormatNumber(Importo.Text, 2)
            rrcd1.Fields("importoprelievi").Value = 0
            rrcd1.Fields("eurodepositi").Value = 0
            rrcd1.Fields("europrelievi").Value = 0
        End If


        'Patch 06.01.2007
        If (rrcd1.Fields("europrelievi").Value < 0) Then
            rrcd1.Fields("eurodepositi").Value = (rrcd1.Fields("europrelievi").Value * -1)
            rrcd1.Fields("europrelievi").Value = 0
        End If
        If (rrcd1.Fields("eurodepositi").Value < 0) Then
            rrcd1.Fields("europrelievi").Value = (rrcd1.Fields("eurodepositi").Value * -1)
            rrcd1.Fields("eurodepositi").Value = 0
        End If
        If (rrcd1.Fields("importoprelievi").Value < 0) Then
            rrcd1.Fields("importodepositi").Value = (rrcd1.Fields("importoprelievi").Value * -1)
            rrcd1.Fields("importoprelievi").Value = 0
        End If
        If (rrcd1.Fields("importodepositi").Value < 0) Then
            rrcd1.Fields("importoprelievi").Value = (rrcd1.Fields("importodepositi").Value * -1)
            rrcd1.Fields("importodepositi").Value = 0
        End If
        ' Description is left untouched when Text1 is empty and is otherwise cut to 60 characters.
        If Not IsNt(Text1.Text) Then rrcd1.Fields("Description").Value = Microsoft.VisualBasic.Left(Text1.Text, 60)
        rrcd1.Fields("DataReport").Value = Data_report.Text
        rrcd1.Fields("IdGruppo").Value = C_IdGruppo
        ' From here on, runtime errors do not stop the method. A failed Badge write is discarded
        ' by Err.Clear, while a failed Update sets Errore and cancels the pending edit.
        On Error Resume Next
        rrcd1.Fields("Badge").Value = N_Badge
        Err.Clear()
        rrcd1.Update()
        If Err.Number <> 0 Then Errore = True : rrcd1.CancelUpdate() : rrcd1.Close() : Exit Sub
        rrcd1.Close()
        Dim A_transazione, A_Transazione_Storno, A_Sede_Transazione, A_SedeStorno As Double

        ' The current grid row decides whether the balancing row is recalculated. Nothing happens
        ' when that row belongs to N_transizioneRipartita, has no number, or is itself the
        ' balancing row.
        A_transazione = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("numerotransazione").Value
        A_Transazione_Storno = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("NumeroTransazioneStorno").Value
        A_Sede_Transazione = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("IdSede").Value
        A_SedeStorno = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("IdSedeStorno").Value
        If A_Transazione_Storno = N_transizioneRipartita Or A_transazione = N_transizioneRipartita Or IsNt(A_transazione) Then Exit Sub
        If A_Transazione_Storno = A_transazione Then Exit Sub

        ' Four updates run in one batch on the balancing row, each setting one side to the sum of
        ' the opposite side over all other rows. Example: other rows with deposits of 30 and 20
        ' give the balancing row EuroPrelievi 50.
        sql = " UPDATE TempLgg" & NomePc
        sql = sql & vbCrLf & " SET EuroDepositi = "
        sql = sql & vbCrLf & " (SELECT Sum(EuroPrelievi) FROM TempLgg" & NomePc & " TT "
        sql = sql & vbCrLf & " WHERE NOT NumeroTransazione= NumeroTransazioneStorno) "
        sql = sql & vbCrLf & " WHERE NumeroTransazione=NumeroTransazioneStorno"

        sql = sql & vbCrLf & " "
        sql = sql & vbCrLf & " UPDATE TempLgg" & NomePc
        sql = sql & vbCrLf & " SET EuroPrelievi  = "
        sql = sql & vbCrLf & " (SELECT Sum(EuroDepositi) FROM TempLgg" & NomePc & " TT "
        sql = sql & vbCrLf & " WHERE NOT NumeroTransazione= NumeroTransazioneStorno) "
        sql = sql & vbCrLf & " WHERE NumeroTransazione=NumeroTransazioneStorno"

        sql = sql & vbCrLf & " "
        sql = sql & vbCrLf & " UPDATE TempLgg" & NomePc
        sql = sql & vbCrLf & " SET ImportoDepositi = "
        sql = sql & vbCrLf & " (SELECT Sum(ImportoPrelievi) FROM TempLgg" & NomePc & " TT "
        sql = sql & vbCrLf & " WHERE NOT NumeroTransazione= NumeroTransazioneStorno) "
        sql = sql & vbCrLf & " WHERE NumeroTransazione=NumeroTransazioneStorno"

        sql = sql & vbCrLf & " "
        sql = sql & vbCrLf & " UPDATE TempLgg" & NomePc
        sql = sql & vbCrLf & " SET ImportoPrelievi  = "
        sql = sql & vbCrLf & " (SELECT Sum(ImportoDepositi) FROM TempLgg" & NomePc & " TT "
        sql = sql & vbCrLf & " WHERE NOT NumeroTransazione= NumeroTransazioneStorno) "
        sql = sql & vbCrLf & " WHERE NumeroTransazione=NumeroTransazioneStorno"
        cn.Execute(sql)
    End Sub
    ''' <summary>
    ''' Validates the origin values in much the same order as Salvataggio, then makes sure a
    ''' balancing row exists.
    ''' </summary>
    Private Sub SalvataggioStorno()

        If IsNt(C_sedeAmmOrigine) Then
            Errore = True
            If UsaSedeAmm() Then
                ComboSedeAmm.Focus()
            Else
                ComboSede.Focus()
            End If
            Exit Sub
        End If
        If IsNt(C_ContoOrigine) Then
            Errore = True
            DcBItem.Focus()
            Exit Sub
        End If
        If IsNt(DescrizioneOrigine.Text) Then
            Errore = True
            DescrizioneOrigine.Focus()
            Exit Sub
        End If
        If IsNt(C_IdGruppoOrigine) Then
            Errore = True
            MsgBox(S_WarnNonCompatibile())
            DcBItem.Focus()
            Exit Sub
        End If


        If Not IsDate(DataOrigine.Text) Then Errore = True : Exit Sub
        If Not IsDate(DatareportOrigine.Text) Then Errore = True : Exit Sub
        If IsNt(C_ContoOrigine) Then
            Errore = True
            MsgBox(S_MancaConto())
            Exit Sub
        End If

        ' 08/09 sistemata la riscrittura delle stesure 

        'Patch gestione corretta delle date
        If Not ControllaDate(CDate(DataOrigine.Text), CDate(DatareportOrigine.Text), C_progettorendicontoOrigine, Sede_PassaggioRipartita) Then
            MsgBox(S_WrongDate, MsgBoxStyle.Critical)
            Errore = True
            DataOrigine.Focus()
            Exit Sub
        End If

        ' Only the first matching balancing row is touched, and for an existing one only
        ' Description is rewritten. A new one is built from the origin account, sites, group and
        ' date, but its contact, currency and badge come from the fields that Salvataggio uses.
        TblInput = "Select * from TempLgg" & NomePc & " WHERE NumeroTransazione= NumeroTransazioneStorno"

        rrcd1.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If rrcd1.EOF Then
            rrcd1.AddNew()
            rrcd1.Fields("idsede").Value = 0
            rrcd1.Fields("numerotransazione").Value = 0

            rrcd1.Fields("idsedecompetenza").Value = C_SedeCompetenzaOrigine
            rrcd1.Fields("dataTransazione").Value = DataOrigine.Text

            rrcd1.Fields("idconto").Value = C_ContoOrigine
            rrcd1.Fields("idContatto").Value = 0
            rrcd1.Fields("idprogettoadmin").Value = C_Contatto
            ' Both project columns take the account's linked project, without the 10000001
            ' threshold that Salvataggio applies.
            rrcd1.Fields("idprogettorendiconto").Value = Progetto_Collegato(rrcd1.Fields("idconto").Value)
            rrcd1.Fields("idprogetto").Value = Progetto_Collegato(rrcd1.Fields("idconto").Value)
            rrcd1.Fields("IdValuta").Value = C_Valuta
            rrcd1.Fields("IdGruppo").Value = C_IdGruppoOrigine
            rrcd1.Fields("idsedeamm").Value = C_sedeAmmOrigine
            rrcd1.Fields("Badge").Value = N_Badge

        End If
        rrcd1.Fields("Description").Value = DescrizioneOrigine.Text
        On Error Resume Next
        Err.Clear()
        rrcd1.Update()
        If Err.Number <> 0 Then Errore = True : rrcd1.CancelUpdate() : rrcd1.Close() : Exit Sub

        rrcd1.Close()

        ' After a successful update the storno row pointer and Id_Transazione are cleared, then
        ' Ridimensiona, Close_rrcd and Calcola_balance run with errors ignored.
        N_rigaStorno = 0

        Id_Transazione = 0
        On Error Resume Next
        Ridimensiona()
        Close_rrcd()
        Call Calcola_balance()

    End Sub

    ''' <summary>
    ''' Keeps the grid 19 pixels narrower than the form and stretches Label21 across the top; Height
    ''' is left out of BoundsSpecified, so the label keeps its height.
    ''' </summary>
    Private Sub M_RipartisciCor_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Resize

        On Error Resume Next
        DataGrid1.Width = Me.Width - 19
        Label21.Width = Me.Width
        Label21.SetBounds(0, 0, Me.Width, 0, Windows.Forms.BoundsSpecified.X Or Windows.Forms.BoundsSpecified.Y Or Windows.Forms.BoundsSpecified.Width)

    End Sub

    ''' <summary>
    ''' Clears the shared transaction and site values so that the next use starts with no selected
    ''' transaction, then hands control back through Back_Form.
    ''' </summary>
    Private Sub M_RipartisciCor_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        On Error Resume Next
        N_Origine = 0
        N_transizioneStorno = 0
        Sede_PassaggioStorno = 0
        N_transizioneRipartita = 0
        Sede_PassaggioRipartita = 0

        N_transizione = 0
        Id_Transazione = 0
        Sede_Passaggio = 0
        Id_Transferhq = 0

        N_transizione = 0
        Sede_Passaggio = 0
        Id_Transferhq = 0

        Call Back_Form()
    End Sub


End Class
