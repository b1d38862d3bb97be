' Form that opens an existing pair of linked double-entry transactions as a transfer between two
' accounts through a transit account. Load fills the account, project, site and transit-account
' combos, then calls Apertura. Apertura uses N_transizione and Sede_Passaggio to find both linked
' transaction numbers and reads their non-transit rows into separate debit and credit variables.
' It then turns those ids into the text shown in the controls through CaricaValore. Any runtime
' error shows a message box, and execution resumes at the next statement.
Partial Friend Class I_GiroContoCorr
    Inherits System.Windows.Forms.Form

    Private Sub Apertura()
        Dim Id As Double
        Replicate = False
        On Error GoTo Err_Caricacontrolli
        Dim Rs1 As ADODB.Recordset
        Rs1 = rrcd1
        ' A linked pair can hold the transaction in either column, so both columns are tested. The
        ' first matching row supplies the two numbers. If no row matches, reading Fields at EOF
        ' raises an error that goes to the handler, and the textboxes keep their previous text.
        sql = "select * from partitadoppiaCollegate"
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & " (numerotransazione = " & N_transizione
        sql = sql & vbCrLf & " or numerotransazione1 = " & N_transizione
        sql = sql & vbCrLf & ") and IdSede = " & Sede_Passaggio


        Rs1.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        With Rs1
            If Not IsNt(Rs1.Fields("numerotransazione").Value) Then
                Numerotransazione_S.Text = Rs1.Fields("numerotransazione").Value
            End If
            If Not IsNt(Rs1.Fields("numerotransazione1").Value) Then
                Numerotransazione_C.Text = Rs1.Fields("numerotransazione1").Value
            End If
            Rs1.Update()
        End With
        Rs1.Close()
        Rs1 = Nothing

        Dim RsDaLavorare As ADODB.Recordset
        RsDaLavorare = rrcd1
        sql = "select * from partitadoppia"
        sql = sql & vbCrLf & " WHERE not "
        sql = sql & vbCrLf & " ("
        ' The excluded transit accounts are built from up to two ids. The " or " is added only if
        ' an earlier idconto clause is already in sql, which is found by searching for "idconto".
        ' With ids 12 and 15 this gives "not ( idconto = 12 or idconto = 15 )"; with only 15 it
        ' gives "not ( idconto = 15 )".
        Id = F_IdContoTransitorio()
        If Not IsNt(Id) Then
            sql = sql & vbCrLf & " idconto = " & Id
        End If
        Id = F_IdContoTransitorioE()
        If Not IsNt(Id) Then
            Select Case InStr(sql, "idconto")
                Case Is > 0
                    sql = sql & vbCrLf & " or "
            End Select
            sql = sql & vbCrLf & " idconto = " & Id
        End If
        sql = sql & vbCrLf & " )"
        sql = sql & vbCrLf & " and  "
        sql = sql & vbCrLf & " ("
        ' Val of an empty textbox is 0, so a side with no linked number matches transaction 0.
        sql = sql & vbCrLf & " numerotransazione=" & Val(Numerotransazione_C.Text)
        sql = sql & vbCrLf & " or "
        sql = sql & vbCrLf & " numerotransazione=" & Val(Numerotransazione_S.Text)
        sql = sql & vbCrLf & " )"
        sql = sql & vbCrLf & " and  "
        sql = sql & vbCrLf & " ("
        sql = sql & vbCrLf & " idsede=" & Sede_Passaggio
        sql = sql & vbCrLf & " )"
        ' Every row overwrites the same date, description and amount controls, so the last row in
        ' this order decides what they show.
        sql = sql & vbCrLf & " ORDER BY  europrelievi, importoprelievi "


        RsDaLavorare.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        Do While Not RsDaLavorare.EOF
            With RsDaLavorare
                Iddate.Text = .Fields("DataTransazione").Value
                C_Valuta = .Fields("IdValuta").Value
                Descrizione.Text = .Fields("Description").Value
                If Not IsNt(.Fields("definito").Value) Then Check3.CheckState = System.Windows.Forms.CheckState.Checked
                If Not IsNt(.Fields("definito").Value) Then Check3.CheckState = System.Windows.Forms.CheckState.Checked
                ' A row with a positive withdrawal amount in either currency fills the credit-side
                ' variables, and any other row fills the debit side. For example, europrelievi 100
                ' is credit, while 0 in both withdrawal columns is debit.
                If (.Fields("europrelievi").Value > 0 Or .Fields("importoprelievi").Value > 0) Then
                    V_Valuta.Text = .Fields("importoprelievi").Value
                    V_Euro.Text = .Fields("europrelievi").Value
                    C_progetto_Credito = .Fields("idProgettoRendiconto").Value
                    C_ContoCredito = .Fields("idconto").Value
                    C_ContattoCredito = .Fields("idContatto").Value
                    C_SedeAmmCredito = .Fields("idsedeamm").Value
                    C_SedeCompetenzaCredito = .Fields("idsedecompetenza").Value
                    ' Badge is kept apart from idContato because, when present, it later overrides
                    ' the contact shown.
                    If Not IsNt(.Fields("Badge").Value) Then N_BadgeCredito = .Fields("Badge").Value
                Else
                    V_Valuta.Text = .Fields("importodepositi").Value
                    V_Euro.Text = .Fields("eurodepositi").Value
                    C_progetto_Debito = .Fields("idProgettoRendiconto").Value
                    C_ContoDebito = .Fields("idconto").Value
                    C_ContattoDebito = .Fields("idContatto").Value
                    C_SedeAmmDebito = .Fields("idsedeamm").Value
                    C_SedeCompetenzaDebito = .Fields("idsedecompetenza").Value
                    If Not IsNt(.Fields("Badge").Value) Then N_BadgeDebito = .Fields("Badge").Value

                End If
                .Update()
            End With
            RsDaLavorare.MoveNext()
        Loop
        RsDaLavorare.Close()
        RsDaLavorare = Nothing


        Dim RsDaLavorare1 As ADODB.Recordset
        RsDaLavorare1 = rrcd1
        ' Same filter without the NOT, so only the transit-account rows are returned. The first
        ' row's idconto becomes C_ContoAppoggio. With no rows, the value Load set from
        ' F_IdContoTransitorioE stays.
        sql = "select * from partitadoppia"
        sql = sql & vbCrLf & " WHERE  "
        sql = sql & vbCrLf & " ("
        Id = F_IdContoTransitorio()
        If Not IsNt(Id) Then
            sql = sql & vbCrLf & " idconto = " & Id
        End If
        Id = F_IdContoTransitorioE()
        If Not IsNt(Id) Then
            Select Case InStr(sql, "idconto")
                Case Is > 0
                    sql = sql & vbCrLf & " or "
            End Select
            sql = sql & vbCrLf & " idconto = " & Id
        End If
        sql = sql & vbCrLf & " )"
        sql = sql & vbCrLf & " and  "
        sql = sql & vbCrLf & " ("
        sql = sql & vbCrLf & " numerotransazione=" & Val(Numerotransazione_C.Text)
        sql = sql & vbCrLf & " or "
        sql = sql & vbCrLf & " numerotransazione=" & Val(Numerotransazione_S.Text)
        sql = sql & vbCrLf & " )"
        sql = sql & vbCrLf & " and  "
        sql = sql & vbCrLf & " ("
        sql = sql & vbCrLf & " idsede=" & Sede_Passaggio
        sql = sql & vbCrLf & " )"
        sql = sql & vbCrLf & " ORDER BY  europrelievi, importoprelievi "


        RsDaLavorare1.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If RsDaLavorare1.EOF = False Then
            C_ContoAppoggio = RsDaLavorare1.Fields("idconto").Value
        End If
        RsDaLavorare1.Close()
        RsDaLavorare1 = Nothing


        ' Contacts are first shown by id, then replaced by a badge match when a badge was read, so
        ' the badge takes precedence over the id.
        DataCombo2.Text = CaricaValore("contatti", "NomeSocietà + ' ' + Badge", "idcontatto", C_ContattoDebito)
        DataCombo4.Text = CaricaValore("contatti", "NomeSocietà + ' ' + Badge", "idcontatto", C_ContattoCredito)
        If IsNt(N_BadgeCredito) = False Then DataCombo4.Text = CaricaLikeValore("contatti", "NomeSocietà + ' ' + Badge", "badge", N_BadgeCredito)
        If IsNt(N_BadgeDebito) = False Then DataCombo2.Text = CaricaLikeValore("contatti", "NomeSocietà + ' ' + Badge", "badge", N_BadgeDebito)
        DcCredito.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_ContoCredito)
        DCDebito.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_ContoDebito)
        DcCTransitorio.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_ContoAppoggio)

        DC_Valuta.Text = CaricaValore("valute", "descrizione", "id", C_Valuta)

        DcProgetto.Text = CaricaValore("progetti", "titolobreve", "id", C_progetto_Debito)
        DcProgetto1.Text = CaricaValore("progetti", "titolobreve", "id", C_progetto_Credito)
        ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeCompetenzaDebito)
        ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmmDebito)
        ComboSede1.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeCompetenzaCredito)
        ComboSedeAmm1.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmmCredito)


        ' Keeps the normal path from falling into the error handler.
        Exit Sub
Err_Caricacontrolli:
        MsgBox(Err.Description)
        Resume Next
    End Sub

    ''' <summary>
    ''' Order matters here: the combos are filled before Apertura sets their text, and the site
    ''' defaults are applied only after Apertura has read the stored values.
    ''' </summary>
    Private Sub I_GiroContoCorr_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        TraduciFormI_GirocontoCorr()
        On Error Resume Next
        ' An unset accounting name defaults to "Partitadoppia".
        If IsNt(NomeContabilità) = True Then NomeContabilità = "Partitadoppia"
        Carica_ContiDebito()
        Carica_ContiCredito()
        CaricaCB(DcProgetto, "SELECT ID,titolobreve, Description, Type, Number,idsede From progetti  where chiuso=0 or chiuso is null  ORDER BY Titolobreve", "TitoloBreve", "id")
        CaricaCB(DcProgetto1, "SELECT ID,titolobreve, Description, Type, Number,idsede From progetti  where chiuso=0 or chiuso is null  ORDER BY Titolobreve", "TitoloBreve", "id")
        ' Default transit account, kept unless Apertura finds a transit row in the stored
        ' transaction.
        C_ContoAppoggio = F_IdContoTransitorioE()
        On Error Resume Next
        ' The administrative-site combos and their labels are shown only when UsaSedeAmm returns
        ' True, for both the debit and credit sides.
        If UsaSedeAmm() = True Then
            ComboSedeAmm.Visible = True : Label10.Visible = True
        Else
            ComboSedeAmm.Visible = False : Label10.Visible = False
        End If
        If UsaSedeAmm() = True Then
            ComboSedeAmm1.Visible = True : Label11.Visible = True
        Else
            ComboSedeAmm1.Visible = False : Label11.Visible = False
        End If
        ' Cleared so that a side Apertura does not fill looks up contact 0 instead of a value left
        ' from before.
        C_ContattoDebito = 0
        C_ContattoCredito = 0
        CaricaCB(ComboSede, "Select * from elencosedi order by città", "Città", "idsede")
        CaricaCB(ComboSedeAmm1, "Select * from elencosedi order by città", "Città", "idsede")
        CaricaCB(ComboSede1, "Select * from elencosedi order by città", "Città", "idsede")
        CaricaCB(ComboSedeAmm, "Select * from elencosedi order by città", "Città", "idsede")
        On Error Resume Next
        If UsaSedeAmm() = True Then
            ComboSedeAmm.Visible = True
            ComboSedeAmm1.Visible = True
        End If


        ' The transit combo lists only the two transit accounts, with the report code added to the
        ' name. The inner join leaves out any account whose group has no matching gruppicoge row.
        TblInput = "select "
        TblInput = TblInput & " IdConto, "
        TblInput = TblInput & " NomeConto + ' ' +  contoreport as nomeconto,"
        TblInput = TblInput & " IdProgetto,"
        TblInput = TblInput & " IdGruppoCoge,"
        TblInput = TblInput & " conti.IDTipoConto, "
        TblInput = TblInput & " conti.idmastro,  "
        TblInput = TblInput & " gruppicoge.budgetitem"
        TblInput = TblInput & " from conti "
        TblInput = TblInput & " inner join  gruppicoge on conti.idgruppocoge=gruppicoge.idgruppo "
        TblInput = TblInput & " WHERE  "
        TblInput = TblInput & " ("
        TblInput = TblInput & " idconto = " & F_IdContoTransitorio()
        TblInput = TblInput & " or "
        TblInput = TblInput & " idconto = " & F_IdContoTransitorioE()
        TblInput = TblInput & " )"
        TblInput = TblInput & " ORDER BY  NomeConto + ' ' +  contoreport "
        CaricaCB(DcCTransitorio, TblInput, "NomeConto", "idconto")
        On Error Resume Next
        ComboSede.Text = ""

        ' Loads the stored transaction into the variables and combos filled above.
        Apertura()
        ' An administrative site that is unset falls back to the competence site. For example,
        ' competence 3 with administrative site unset gives administrative site 3.
        If IsNt(C_SedeCompetenzaDebito) = False Then
            If IsNt(C_SedeAmmDebito) = True And IsNt(C_SedeCompetenzaDebito) = False Then C_SedeAmmDebito = C_SedeCompetenzaDebito
        End If

        ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmmDebito)
        ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeCompetenzaDebito)
        ' Runs after the combo text is set, so Id_SedeGlobale changes only the variable, not what
        ' ComboSedeAmm shows.
        If IsNt(C_SedeAmmDebito) = True Then C_SedeAmmDebito = Id_SedeGlobale

        Iddate.Focus()
    End Sub

End Class
