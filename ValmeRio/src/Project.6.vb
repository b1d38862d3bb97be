Partial Class Project
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Area chosen on the form as a Double. It is checked before anything else, stored as idareabil
    ''' in AreaBilProgetti, and pushed into areabilong for the project's accounts.
    ''' </summary>
    Private C_Area As Double

    ''' <summary>
    ''' Callers must read ApriDbSede.Errore afterwards. It is True after any failed check, a failed
    ''' SalvataggioNew or a refused overwrite, and stays False once the full save path has run.
    ''' </summary>
    Private Sub Salvataggio()
        ' A is reused for each date taken from a text box. The assignment converts the text with
        ' VB's implicit string-to-date rules for the current culture.
        Dim F As Boolean, A As System.DateTime
        Dim TipoRilevato As Boolean
        Dim rs2 As ADODB.Recordset

        ' NomeFuturo starts as the typed description, so the duplicate check below uses what the
        ' user entered. CambiaNome is reset so that only this run decides whether a rename
        ' happens.
        NomeFuturo = Description.Text
        CambiaNome = False
        ' A missing area leaves here with no message and sets Errore to True.
        If IsNt(C_Area) Then
            DcAreaBil.Focus()
            ApriDbSede.Errore = True
            Exit Sub
        End If

        ' Errore is cleared only after the silent area check. From here it stays False unless a
        ' later check, SalvataggioNew or the overwrite prompt sets it.
        ApriDbSede.Errore = False
        ' Each tri-state box is collapsed to Unchecked so that the CheckState values stored later
        ' (InfoEuro, Audit, CoFin) are only 0 (Unchecked) or 1 (Checked), never 2.
        If (Check1.CheckState = CheckState.Indeterminate) Then Check1.CheckState = CheckState.Unchecked

        If (Check2.CheckState = CheckState.Indeterminate) Then Check2.CheckState = CheckState.Unchecked

        If (Check3.CheckState = CheckState.Indeterminate) Then Check3.CheckState = CheckState.Unchecked


        ' The checks run in this fixed order and stop at the first failure. An empty Report
        ' already fails here, because IsNumeric("") is False, so it gets S_WrongData and never
        ' reaches the later emptiness check.
        If Not IsNumeric(Report.Text) Then
            MsgBox(S_WrongData())
            ApriDbSede.Errore = True
        Else
            If Not IsNumeric(C_Area) Then
                MsgBox(S_NonCompleto())
                ApriDbSede.Errore = True
            Else
                ' Type, funder, number and short title must all be present. Each missing one shows
                ' S_NonCompleto, and all except the type also move focus to their own control.
                If IsNt(tipo.Text) Then
                    MsgBox(S_NonCompleto())
                    ApriDbSede.Errore = True
                Else
                    If IsNt(C_finanziatore) Then
                        MsgBox(S_NonCompleto())
                        DcFinanziatore.Focus()
                        ApriDbSede.Errore = True
                    Else
                        If IsNt(Number.Text) Then
                            MsgBox(S_NonCompleto())
                            Number.Focus()
                            ApriDbSede.Errore = True
                        Else
                            If IsNt(Titolobreve.Text) Then
                                MsgBox(S_NonCompleto())
                                Titolobreve.Focus()
                                ApriDbSede.Errore = True
                            Else
                                ' All three dates must parse, including the extension date, so
                                ' IdDateProroga cannot be left blank. For example, an empty
                                ' IdDateProroga gives IsDate("") = False, shows S_WrongDate and
                                ' focuses that box.
                                If Not IsDate(Iddatestart.Text) Then
                                    MsgBox(S_WrongDate())
                                    Iddatestart.Focus()
                                    ApriDbSede.Errore = True
                                Else
                                    If Not IsDate(Iddateend.Text) Then
                                        MsgBox(S_WrongDate())
                                        Iddateend.Focus()
                                        ApriDbSede.Errore = True
                                    Else
                                        If Not IsDate(IdDateProroga.Text) Then
                                            MsgBox(S_WrongDate())
                                            IdDateProroga.Focus()
                                            ApriDbSede.Errore = True
                                        Else
                                            ' The seat and the currency have their own messages
                                            ' (S_MancaSede, S_SelCurr). The other missing values
                                            ' share S_NonCompleto.
                                            If IsNt(C_Sede) Then
                                                MsgBox(S_MancaSede())
                                                DataCombo1.Focus()
                                                ApriDbSede.Errore = True
                                            Else
                                                If IsNt(C_Stato) Then
                                                    MsgBox(S_NonCompleto())
                                                    DataComboStato.Focus()
                                                    ApriDbSede.Errore = True
                                                Else
                                                    If IsNt(C_Valuta) Then
                                                        MsgBox(S_SelCurr())
                                                        DataCombo3.Focus()
                                                        ApriDbSede.Errore = True
                                                    Else
                                                        If IsNt(C_Area) Then
                                                            MsgBox(S_NonCompleto())
                                                            DcAreaBil.Focus()
                                                            ApriDbSede.Errore = True
                                                        Else
                                                            If IsNt(Report.Text) Then
                                                                MsgBox(S_NonCompleto())
                                                                Report.Focus()
                                                                ApriDbSede.Errore = True
                                                            Else
                                                                ' The total percentage is optional. When it is
                                                                ' filled, its text is compared numerically with 100.
                                                                ' For example, "120" exceeds 100, so the warning is
                                                                ' shown, focus goes to QuotaOng and the method exits
                                                                ' with Errore True.
                                                                If Not IsNt(QuoteTotali.Text) Then
                                                                    If QuoteTotali.Text > 100 Then
                                                                        QuotaOng.Focus()
                                                                        MsgBox(S_WarnWrongPercent())
                                                                        ApriDbSede.Errore = True
                                                                        Exit Sub
                                                                    End If
                                                                End If
                                                                F = False 'F indica se non è presente un progetto con lo stesso nome
                                                                Cursor = Cursors.UpArrow
                                                                Cursor = Cursors.Default
                                                                ' A missing Id_Progetto means a new project.
                                                                ' SalvataggioNew creates it first, and both names
                                                                ' are then reloaded from F_TabBudget, so NomeOld
                                                                ' equals NomeFuturo and the rename block below is
                                                                ' skipped.
                                                                If IsNt(Id_Progetto) Then
                                                                    SalvataggioNew()
                                                                    If ApriDbSede.Errore Then Exit Sub
                                                                    NomeOld = F_TabBudget(Id_Progetto)
                                                                    NomeFuturo = F_TabBudget(Id_Progetto)
                                                                    Cursor = Cursors.WaitCursor
                                                                End If

                                                                ' Looks for a different progetti row (id not equal)
                                                                ' whose description matches the new name. Single
                                                                ' quotes are doubled so the name fits inside the SQL
                                                                ' literal.
                                                                If Not IsNt(Id_Progetto) And Not IsNt(NomeFuturo) Then
                                                                    ' rs2 refers to the same recordset object as rrcd1,
                                                                    ' so the Close calls here leave rrcd1 closed and
                                                                    ' ready for its next Open.
                                                                    rs2 = rrcd1
                                                                    ' 3 and 2 are ADO's adOpenStatic cursor and
                                                                    ' adLockPessimistic lock, the same pair used for
                                                                    ' every Open in this method.
                                                                    rs2.Open("select * from progetti where not id = " & Id_Progetto & " and  description  like '" & Replace(NomeFuturo, "'", "''") & "'", cn, 3, 2)
                                                                    If Not rs2.EOF Then
                                                                        rs2.Close()
                                                                        ' When the name already exists, answering No aborts
                                                                        ' with nothing written and Errore True. Answering
                                                                        ' Yes carries on and saves under the duplicate name.
                                                                        If MsgBox(S_AskEsisteSostituisco(), MsgBoxStyle.YesNo + MsgBoxStyle.Question) = MsgBoxResult.No Then
                                                                            MsgBox(S_InfoNonSalvo())
                                                                            Number.Focus()
                                                                            Cursor = Cursors.Default
                                                                            ApriDbSede.Errore = True
                                                                            Exit Sub
                                                                        End If
                                                                    Else
                                                                        F = True
                                                                        rs2.Close()
                                                                    End If

                                                                    rs2 = Nothing
                                                                End If

                                                                ' A rename is considered only when an old name
                                                                ' exists and differs ignoring case. For example,
                                                                ' "Alfa" to "ALFA" gives equal LCase values, so no
                                                                ' table is touched.
                                                                If Not IsNt(NomeOld) And LCase(NomeOld) <> LCase(NomeFuturo) Then
                                                                    If Not IsNt(NomeOld) Then

                                                                        ' CambiaNome becomes True when TrovaTabella finds
                                                                        ' the old name, either directly through Ce1 or
                                                                        ' through TipoRilevato combined with Ce2 finding the
                                                                        ' new name.
                                                                        TipoRilevato = TrovaTabella(NomeOld)
                                                                        Ce1 = TrovaTabella(NomeOld)
                                                                        Ce2 = TrovaTabella(NomeFuturo)
                                                                        If Ce2 = True Then
                                                                            If TipoRilevato = True Then CambiaNome = True
                                                                        End If
                                                                        If Ce1 = True Then CambiaNome = True
                                                                    End If

                                                                    ' Before the new identity is written, the current
                                                                    ' Description, Type and Number are copied into the
                                                                    ' NomeOld, TypeOld and NumberOld columns, so the
                                                                    ' previous values are kept on the row.
                                                                    If CambiaNome = True Then
                                                                        TblInput = "select * from progetti  where id=" & Id_Progetto
                                                                        rrcd1.Open(TblInput, cn, 3, 2)
                                                                        rrcd1.MoveFirst()
                                                                        rrcd1.Fields("NomeOld").Value = rrcd1.Fields("Description").Value
                                                                        rrcd1.Fields("TypeOld").Value = rrcd1.Fields("Type").Value
                                                                        rrcd1.Fields("NumberOld").Value = rrcd1.Fields("Number").Value
                                                                        rrcd1.Fields("Type").Value = Trim(tipo.Text)
                                                                        rrcd1.Fields("Number").Value = Trim(Number.Text)
                                                                        rrcd1.Fields("Description").Value = Trim(Description.Text)
                                                                        rrcd1.Update()
                                                                        rrcd1.Close()

                                                                        ' If a table with the new name already exists, it is
                                                                        ' first renamed to the new name plus "Old" so the
                                                                        ' old table can take the new name. For example, with
                                                                        ' tables P1 and P2, renaming P1 to P2 turns P2 into
                                                                        ' P2Old and then P1 into P2.
                                                                        If Not IsNt(NomeOld) And Not IsNt(NomeFuturo) Then
                                                                            Ce2 = TrovaTabella(NomeFuturo)
                                                                            If Ce2 = True Then
                                                                                sql = "sp_rename '" & Replace(NomeFuturo, "'", "''") & "', '" & Replace(NomeFuturo, "'", "''") & "Old', 'OBJECT'"
                                                                                EseguiSqlComm(sql)
                                                                            End If
                                                                            ' From here until the On Error GoTo below, errors
                                                                            ' are skipped, so a failed sp_rename or any later
                                                                            ' failing statement does not stop the save.
                                                                            On Error Resume Next
                                                                            sql = "sp_rename '" & Replace(NomeOld, "'", "''") & "', '" & Replace(NomeFuturo, "'", "''") & "', 'OBJECT'"
                                                                            EseguiSqlComm(sql)
                                                                            NomeOld = NomeFuturo
                                                                        End If
                                                                        ' Both names are reloaded from F_TabBudget after the
                                                                        ' rename, so later steps use the stored name rather
                                                                        ' than the typed one.
                                                                        NomeOld = F_TabBudget(Id_Progetto)
                                                                        NomeFuturo = F_TabBudget(Id_Progetto)
                                                                    End If
                                                                End If

                                                                ' Rates and the budget are processed after the
                                                                ' record exists and any rename is done, and before
                                                                ' C_Quale is chosen.
                                                                Memorizza_Tassi()
                                                                Budget_Create()


                                                                ' C_Quale is chosen only when unset. With C_Valuta
                                                                ' 1001 it is 1, or 2 when F_UsaUic is True.
                                                                ' Otherwise, with V_VELLALOR set, it is 5 when
                                                                ' DataCombo3.Text matches "Usd" by Like and 7 when
                                                                ' not; without V_VELLALOR it is 3. The value is
                                                                ' stored as IdWhat.
                                                                If IsNt(C_Quale) Then
                                                                    If C_Valuta = 1001 Then
                                                                        C_Quale = 1
                                                                        If F_UsaUic() = True Then C_Quale = 2
                                                                    Else
                                                                        If V_VELLALOR Then
                                                                            If DataCombo3.Text Like "Usd" = False Then
                                                                                C_Quale = 7
                                                                            Else
                                                                                C_Quale = 5
                                                                            End If
                                                                        Else
                                                                            C_Quale = 3
                                                                        End If
                                                                    End If
                                                                End If
                                                                ' Carica_Progetto runs before the progetti row is
                                                                ' reopened. The values written below are read from
                                                                ' the controls after that call.
                                                                Call Carica_Progetto()

                                                                ' carica memorizza data salvataggio rapporto
                                                                TblInput = "select * from progetti  where id=" & Id_Progetto
                                                                rrcd1.Open(TblInput, cn, 3, 2)

                                                                Dim Titolass As String
                                                                Titolass = Trim(Titolobreve.Text)
                                                                ' The short title is cut to its first 30 characters.
                                                                ' For example, a 45-character title keeps characters
                                                                ' 1 to 30.
                                                                If Len(Titolass) > 30 Then
                                                                    Titolass = Mid(Titolass, 1, 30)
                                                                End If
                                                                rrcd1.Fields("IdFinanziatore").Value = C_finanziatore
                                                                rrcd1.Fields("Type").Value = Trim(tipo.Text)
                                                                rrcd1.Fields("Description").Value = Trim(Description.Text)
                                                                rrcd1.Fields("InfoEuro").Value = Check1.CheckState
                                                                rrcd1.Fields("titolobreve").Value = Trim(Titolass)

                                                                ' The dates were validated above. Each is written
                                                                ' only when it parses, converted through the
                                                                ' DateTime variable A.
                                                                If IsDate(Iddatestart.Text) Then
                                                                    A = Iddatestart.Text
                                                                    rrcd1.Fields("iddatestart").Value = A
                                                                End If
                                                                ' iddate is filled only while empty, with DataDef's
                                                                ' year, month and day through DateSerial. Any time
                                                                ' part is dropped, and later saves keep that first
                                                                ' value.
                                                                If IsNt(rrcd1.Fields("iddate").Value) Then
                                                                    A = DateSerial(Year(DataDef), Month(DataDef), Day(DataDef))
                                                                    rrcd1.Fields("iddate").Value = A
                                                                End If


                                                                If IsDate(Iddateend.Text) Then
                                                                    A = Iddateend.Text
                                                                    rrcd1.Fields("iddateend").Value = A
                                                                End If

                                                                If IsDate(IdDateProroga.Text) Then
                                                                    A = IdDateProroga.Text
                                                                    rrcd1.Fields("IdDateProroga").Value = A
                                                                End If


                                                                ' Under Resume Next, a field assignment that fails,
                                                                ' for example text that does not convert to the
                                                                ' column type, is skipped and the remaining fields
                                                                ' are still written.
                                                                On Error Resume Next
                                                                rrcd1.Fields("ProjectLocation").Value = ProjectLocation.Text
                                                                rrcd1.Fields("QuotaOng").Value = QuotaOng.Text
                                                                rrcd1.Fields("QuotaTerzi").Value = QuotaTerzi.Text
                                                                rrcd1.Fields("QuotaVal").Value = QuotaVal.Text
                                                                rrcd1.Fields("mesiExtra").Value = MesiExtra.Text
                                                                rrcd1.Fields("idconto").Value = C_settore
                                                                ' The four month fields are always set to 3, 6, 9
                                                                ' and 12, whatever the row held before.
                                                                rrcd1.Fields("mese1").Value = 3
                                                                rrcd1.Fields("mese2").Value = 6
                                                                rrcd1.Fields("mese3").Value = 9
                                                                rrcd1.Fields("mese4").Value = 12
                                                                ' idsede is written again unconditionally just
                                                                ' below, so the last assignment decides.
                                                                ' ProjectLocation is likewise written first raw and
                                                                ' then trimmed, and the trimmed value is what gets
                                                                ' stored.
                                                                If Not IsNt(C_Sede) Then rrcd1.Fields("idsede").Value = C_Sede
                                                                rrcd1.Fields("Report").Value = Report.Text
                                                                rrcd1.Fields("idsede").Value = C_Sede
                                                                ' A missing currency defaults to 1001 before it is
                                                                ' stored as IdValutaReport.
                                                                If IsNt(C_Valuta) Then C_Valuta = 1001
                                                                rrcd1.Fields("IdValutaReport").Value = C_Valuta
                                                                rrcd1.Fields("ProjectLocation").Value = Trim(ProjectLocation.Text)
                                                                rrcd1.Fields("kindofproject").Value = Trim(kindofproject.Text)
                                                                rrcd1.Fields("primoreport").Value = Report.Text
                                                                rrcd1.Fields("number").Value = Trim(Number.Text)
                                                                rrcd1.Fields("Infoeuro").Value = Check1.CheckState
                                                                rrcd1.Fields("IncLoco").Value = CheckBox1.CheckState


                                                                rrcd1.Fields("IdWhat").Value = C_Quale

                                                                rrcd1.Update()
                                                                rrcd1.Close()


                                                                ' From here, errors jump to Gest_Err. It shows
                                                                ' Err.Description and resumes at the next statement,
                                                                ' so an error is reported but the save continues.
                                                                On Error GoTo Gest_Err
                                                                TblInput = "select * from progettitermine  where id=" & Id_Progetto
                                                                rrcd1.Open(TblInput, cn, 3, 2)
                                                                ' progettitermine holds one row per project, keyed
                                                                ' by id. A new row starts with TassoBudget and
                                                                ' Rendiconto at 0, while an existing row keeps its
                                                                ' values for those two columns.
                                                                If rrcd1.EOF Then
                                                                    rrcd1.AddNew()
                                                                    rrcd1.Fields("TassoBudget").Value = 0
                                                                    rrcd1.Fields("Rendiconto").Value = 0
                                                                Else
                                                                    rrcd1.MoveFirst()
                                                                End If
                                                                rrcd1.Fields("id").Value = Id_Progetto
                                                                ' Empty days become "0" and a missing parent project
                                                                ' becomes 0 before they are written, so these
                                                                ' columns always receive a value.
                                                                If IsNt(Giorni.Text) Then Giorni.Text = "0"
                                                                If Check2.CheckState = CheckState.Indeterminate Then Check2.CheckState = CheckState.Unchecked
                                                                If IsNt(C_ProgettoPrincipale) Then C_ProgettoPrincipale = 0
                                                                rrcd1.Fields("Giorni").Value = Giorni.Text
                                                                rrcd1.Fields("IdStato").Value = C_Stato
                                                                ' Audit is reset to 0 on each save and set to 1 only
                                                                ' while Check2 is checked.
                                                                rrcd1.Fields("Audit").Value = 0

                                                                If Check2.Checked = True Then rrcd1.Fields("Audit").Value = 1

                                                                rrcd1.Fields("idprogettoprincipale").Value = C_ProgettoPrincipale


                                                                rrcd1.Update()
                                                                rrcd1.Close()

                                                                Dim rs1 As New ADODB.Recordset

                                                                ' ProgettiTermineHq is written only when GiorniFR
                                                                ' has text. A row keyed by idprogetto is created if
                                                                ' missing. The monitoring and valuation days are
                                                                ' reset to 0 on each save, and the final-report days
                                                                ' come from GiorniFR.
                                                                If Not IsNt(GiorniFR.Text) Then

                                                                    rs1.Open("Select * from ProgettiTermineHq where IDprogetto = " & Id_Progetto, cn, 3, 2)
                                                                    If rs1.EOF Then
                                                                        rs1.AddNew()
                                                                        rs1.Fields("idprogetto").Value = Id_Progetto
                                                                    End If
                                                                    If IsNt(GiorniFR.Text) Then GiorniFR.Text = 0
                                                                    rs1.Fields("GiorniMonitoraggio").Value = 0
                                                                    rs1.Fields("GiorniValutazione").Value = 0
                                                                    rs1.Fields("GiorniFinalReport").Value = GiorniFR.Text
                                                                    rs1.Update()
                                                                    rs1.Close()
                                                                End If

                                                                On Error GoTo Gest_Err

                                                                ' AreaBilProgetti keeps one row per project, created
                                                                ' if missing, with the area and a CoFin flag of 0 or
                                                                ' 1 from Check3.
                                                                With rrcd1
                                                                    .Open("select * from AreaBilProgetti where idprogetto = " & Id_Progetto, cn, 3, 2)
                                                                    If .EOF Then .AddNew()

                                                                    .Fields("idprogetto").Value = Id_Progetto
                                                                    .Fields("idareabil").Value = C_Area
                                                                    .Fields("CoFin").Value = Check3.CheckState
                                                                    .Update()
                                                                    .Close()
                                                                End With

                                                                ' Every areabilong row whose idconto belongs to a
                                                                ' conti row of this project takes the new area. This
                                                                ' is skipped when Id_Progetto is 10000001 or the
                                                                ' area is missing.
                                                                If Id_Progetto <> 10000001 And Not IsNt(C_Area) Then
                                                                    sql = "Update  areabilong  "
                                                                    sql = sql & vbCrLf & " set IdAreaBil =" & C_Area
                                                                    sql = sql & vbCrLf & " where exists"
                                                                    sql = sql & vbCrLf & " ( select idconto from conti where areabilong.idconto = conti.idconto and  conti.idprogetto = " & Id_Progetto
                                                                    sql = sql & vbCrLf & " )"
                                                                    EseguiSqlComm(sql)
                                                                End If
                                                                If IsNt(Giorni.Text) Then Giorni.Text = "0"

                                                                ' Runs only when both the previous and current seats
                                                                ' are known and differ. Errors in these updates are
                                                                ' skipped under Resume Next.
                                                                If Not IsNt(C_sede_old) And Not IsNt(C_Sede) And Not IsNt(Id_Progetto) Then
                                                                    If Not C_Sede = C_sede_old Then
                                                                        Cursor = Cursors.AppStarting
                                                                        On Error Resume Next
                                                                        ' Linked rows move only for Id_Progetto above
                                                                        ' 10000001. The first three updates are limited to
                                                                        ' this project, while the ElencoSediDipendenze
                                                                        ' update changes every row of the old seat.
                                                                        If Id_Progetto > 10000001 Then
                                                                            EseguiSqlComm("Update partitadoppia set idsedecompetenza = " & C_Sede & " where idsedecompetenza = " & C_sede_old & " and  idprogettorendiconto = " & Id_Progetto)
                                                                            EseguiSqlComm("Update ProgettiDettaglioAttività set idsedecompetenza = " & C_Sede & " where idsedecompetenza = " & C_sede_old & " and idproposta = " & Id_Progetto)
                                                                            EseguiSqlComm("Update Transfershq set idsede = " & C_Sede & " where idsede = " & C_sede_old & " and idprogetto = " & Id_Progetto)
                                                                            EseguiSqlComm("Update ElencoSediDipendenze set idsede = " & C_Sede & " where idsede = " & C_sede_old)

                                                                        End If
                                                                    End If
                                                                End If

                                                                ' RidimensionaSedeSecondaria runs on every
                                                                ' successful save, then the cursor is restored and
                                                                ' focus returns to DataCombo2.
                                                                RidimensionaSedeSecondaria()
                                                                Cursor = Cursors.Default
                                                                Cursor = Cursors.Default
                                                                DataCombo2.Focus()
                                                                Cursor = Cursors.Default

                                                                Exit Sub
' The handler for the On Error GoTo statements above shows the error text, and Resume Next goes
' back to the statement after the one that failed.
Gest_Err:
                                                                MsgBox(Err.Description)
                                                                Resume Next
                                                            End If
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If
    End Sub


End Class
