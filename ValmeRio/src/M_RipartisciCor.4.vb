' Loads a posted double-entry transaction so it can be split across projects and sites. On the
' first activation after Ripeti is set, it reads that transaction's rows for accounts whose
' idmastro is 1 or 4, and sums the local and site-currency debits and credits. It then fills the
' origin fields and the lookup combos, runs the balance and proportion routines, and checks the
' dates. The transaction number and site come from the shared N_transizioneRipartita and
' Sede_PassaggioRipartita, which must be set before the form is activated. A key handler reloads
' the project combo on demand.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Partial Friend Class M_RipartisciCor
    Inherits System.Windows.Forms.Form

    Public WithEvents Label24 As System.Windows.Forms.Label
    ''' <summary>
    ''' These three boxes show the names of the origin row's competence site, reporting project and
    ''' administrative site, filled during activation.
    ''' </summary>
    Public WithEvents SedeCompetenzaOrigine As System.Windows.Forms.TextBox
    Public WithEvents ProgettoOrigineComp As System.Windows.Forms.TextBox
    Public WithEvents sedeAmmOriginale As System.Windows.Forms.TextBox
    Public WithEvents Nrmov As System.Windows.Forms.TextBox

    ''' <summary>
    ''' Delete without Shift clears the stored reporting project id. F8 reloads the list with open
    ''' projects whose title contains the typed text, and F9 reloads it with every project.
    ''' </summary>
    Private Sub DcProgetto_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DcProgetto.KeyUp


        If eventArgs.KeyCode = Keys.Delete And eventArgs.Shift = 0 Then
            ' Only the id is cleared here; the combo text is left as it is.
            C_ProgettoRendiconto = 0
        End If
        If eventArgs.KeyCode = Keys.F8 And eventArgs.Shift = 0 Then
            sql = "Select id,titolobreve from progetti"
            ' The base query has just been assigned without a where clause, so this test always
            ' takes the " where " branch.
            If InStr(1, sql, "where") <> 0 Then
                sql = sql & vbCrLf & " and "
            Else
                sql = sql & vbCrLf & " where "
            End If
            ' The typed text goes through Controlla_Likestringa and is wrapped in % on both sides,
            ' so typing "acqua" matches any title containing it.
            sql = sql & vbCrLf & " titolobreve like '%" & Controlla_Likestringa(DcProgetto.Text) & "%' "
            sql = sql & vbCrLf & "   and (chiuso=0 or chiuso is null ) order by titolobreve"

            CaricaCB(DcProgetto, sql, "titolobreve", "id")
            ' Errors are skipped from here on, so a failed lookup still leaves the reloaded list.
            ' The text is reset to the current project's title and fully selected, so the next
            ' keystroke replaces it.
            On Error Resume Next
            DcProgetto.Text = CaricaValore("progetti", "titolobreve", "id", C_ProgettoRendiconto)
            With DcProgetto
                .Select(0, Len(.Text))
            End With
        End If
        If eventArgs.KeyCode = Keys.F9 And eventArgs.Shift = 0 Then
            sql = "Select id,titolobreve from progetti"
            ' Unlike F8, this list has no chiuso filter, so closed projects appear too.
            sql = sql & vbCrLf & "    order by titolobreve"

            CaricaCB(DcProgetto, sql, "titolobreve", "id")
            On Error Resume Next
            DcProgetto.Text = CaricaValore("progetti", "titolobreve", "id", C_ProgettoRendiconto)
            With DcProgetto
                .Select(0, Len(.Text))
            End With
        End If


    End Sub
    ''' <summary>
    ''' Activated fires each time the form gets focus. The Ripeti flag limits the load to one run
    ''' per request and is cleared at once, so switching windows does not reload the data.
    ''' </summary>
    Private Sub M_RipartisciCor_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        Dim Ip As Double
        Dim X1 As Date, X2 As Date


        If Ripeti = True Then
            Ripeti = False
            CaricaTempRipartizioni()
            Close_rrcd()
            Non_Possibile = False
            Nrmov.Text = N_transizioneRipartita
            C_Sede = Sede_PassaggioRipartita
            On Error Resume Next
            ' The administrative-site combo and its label are visible only when UsaSedeAmm returns
            ' True.
            If UsaSedeAmm() = True Then
                ComboSedeAmm.Visible = True
                Label24.Visible = True
            Else
                ComboSedeAmm.Visible = False
                Label24.Visible = False
            End If
            On Error Resume Next
            Ridimensiona()
            Me.Cursor = System.Windows.Forms.Cursors.Default
            Ripeti = False

            C_Donor = 0
            ' The number and site are concatenated into the SQL. The join keeps only rows whose
            ' account has idmastro 1 or 4, the same filter the account combo uses further down.
            tblinput1 = "SELECT P.* FROM PartitaDoppia P inner join conti c on c.idconto = P.idconto WHERE  "
            tblinput1 = tblinput1 & " numerotransazione = " & N_transizioneRipartita
            tblinput1 = tblinput1 & " and P.idsede = " & Sede_PassaggioRipartita
            tblinput1 = tblinput1 & " and (c.idmastro = 1 or c.idmastro = 4) "

            rrcd4.Open(tblinput1, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

            LocaleDare = 0
            LocaleAvere = 0
            SedeDare = 0
            SedeAvere = 0
            ' The origin fields are overwritten on each row, so the last row's values remain,
            ' while the amounts accumulate. For example, rows with deposits of 100 and 0 and
            ' withdrawals of 0 and 30 give LocaleDare 100 and LocaleAvere 30.
            Do While rrcd4.State = ADODB.ObjectStateEnum.adStateOpen AndAlso rrcd4.EOF = False

                C_progettoOrigine = rrcd4.Fields("idprogetto").Value
                C_progettorendicontoOrigine = rrcd4.Fields("idprogettorendiconto").Value
                C_SedeCompetenzaOrigine = rrcd4.Fields("idsedecompetenza").Value
                DataOrigine.Text = rrcd4.Fields("dataTransazione").Value
                DatareportOrigine.Text = rrcd4.Fields("DataReport").Value
                C_Valuta = rrcd4.Fields("IdValuta").Value

                C_sedeAmmOrigine = rrcd4.Fields("idsedeamm").Value
                ' The administrative site is taken only when the row's value passes IsNt as not
                ' null.
                If IsNt(C_sedeAmmOrigine) = False Then
                    C_SedeAmm = C_sedeAmmOrigine
                    ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_sedeAmmOrigine)
                    sedeAmmOriginale.Text = CaricaValore("elencosedi", "città", "idsede", C_sedeAmmOrigine)
                End If
                LocaleDare = LocaleDare + rrcd4.Fields("importodepositi").Value()
                LocaleAvere = LocaleAvere + rrcd4.Fields("importoprelievi").Value()
                SedeDare = SedeDare + rrcd4.Fields("eurodepositi").Value
                SedeAvere = SedeAvere + rrcd4.Fields("europrelievi").Value
                If IsNt(rrcd4.Fields("Badge").Value) = False Then
                    N_Badge = rrcd4.Fields("Badge").Value
                End If

                Nrmov.Text = rrcd4.Fields("numerotransazione").Value
                ' This overwrites the value just read from the row, so Nrmov always shows the
                ' requested transaction number.
                Nrmov.Text = N_transizioneRipartita
                C_Sede = Sede_PassaggioRipartita
                rrcd4.MoveNext()
            Loop
            ' The amount is the local-currency difference (100 − 30 = 70 in the example) unless
            ' IsNt flags it, in which case the site-currency difference is used.
            ImportoDaRipartire = 0
            If IsNt(LocaleDare - LocaleAvere) = False Then
                ImportoDaRipartire = LocaleDare - LocaleAvere
            Else
                ImportoDaRipartire = SedeDare - SedeAvere
            End If
            rrcd4.Close()

            PropOrigine.Text = FormatNumber(0, 2)
            If IsNt(ImportoDaRipartire) = False Then
                TotaleOriginale.Text = FormatNumber(ImportoDaRipartire, 2)
            Else
                TotaleOriginale.Text = FormatNumber(0, 2)
            End If
            CaricaCB(DataCombo3, "SELECT  idgruppo, budgetitem + ' ' + dettagli as dettagli ,idmacro,number1 From GruppiCoge where gruppicoge.number1 > 0 ORDER BY budgetitem + ' ' + dettagli", "dettagli", "idgruppo")

            sql = "SELECT "
            sql = sql & vbCrLf & " P.idconto"
            sql = sql & vbCrLf & " ,c.nomeconto + ' ' + c.contoreport as conto "
            sql = sql & vbCrLf & " FROM PartitaDoppia P "
            sql = sql & vbCrLf & " inner join conti c on c.idconto = P.idconto WHERE  "
            sql = sql & vbCrLf & " numerotransazione = "
            sql = sql & N_transizioneRipartita
            sql = sql & vbCrLf & " and P.idsede = "
            sql = sql & Sede_PassaggioRipartita
            sql = sql & vbCrLf & " and (c.idmastro = 1 or c.idmastro = 4) "

            sql = sql & vbCrLf & " group by P.idconto,c.nomeconto + ' ' + c.contoreport  "
            sql = sql & vbCrLf & " order by c.nomeconto + ' ' + c.contoreport  "
            CaricaCB(DataCombo1, sql, "Conto", "idconto")
            CaricaCB(ComboSedeAmm, "Select * from elencosedi order by città", "Città", "idsede")
            CaricaCB(ComboSede, "Select * from elencosedi order by città", "Città", "idsede")

            ' When no administrative site was found, C_SedeAmm falls back to the competence site,
            ' if one is set.
            C_SedeC = 0
            If IsNt(C_SedeCompetenza) = False Then
                C_SedeC = C_SedeCompetenza
            End If
            If IsNt(C_SedeC) = False Then
                If IsNt(C_SedeAmm) = True And IsNt(C_SedeC) = False Then
                    C_SedeAmm = C_SedeC
                End If
            End If

            ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
            sedeAmmOriginale.Text = CaricaValore("elencosedi", "città", "idsede", C_sedeAmmOrigine)
            SedeCompetenzaOrigine.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeCompetenzaOrigine)

            Variabile_passaggio = C_Sede

            Ridimensiona()

            CaricaCB(Me.DcProgetto, "SELECT ID,TitoloBreve, Description, Type, Number From progetti  where chiuso=0 or chiuso is null   ORDER BY Titolobreve", "titolobreve", "id")
            On Error Resume Next
            ProgettoOrigineComp.Text = CaricaValore("progetti", "titolobreve", "id", C_progettorendicontoOrigine)
            ProgettoOr.Text = CaricaValore("progetti", "titolobreve", "id", C_progettoOrigine)
            On Error Resume Next
            VisualizzaOrigine()
            ProgettoOrigineComp.Text = CaricaValore("progetti", "titolobreve", "id", C_progettorendicontoOrigine)
            ProgettoOr.Text = CaricaValore("progetti", "titolobreve", "id", C_progettoOrigine)

            ' A positive amount goes to AvereOrigine and a non-positive one, negated, to
            ' DareOrigine. So 70 gives Avere "70", and −70 gives Dare "70". The balance is
            ' computed with these values, then both are reset to "0,00" and the balance is
            ' computed again.
            DareOrigine = "0,00"
            AvereOrigine = "0,00"
            If ImportoDaRipartire > 0 Then
                AvereOrigine = CStr(ImportoDaRipartire)
            Else
                DareOrigine = CStr(ImportoDaRipartire * -1)
            End If
            Calcola_balance()
            AvereOrigine = "0,00"
            DareOrigine = "0,00"
            Calcola_balance()

            VisualizzaProporzione()
            ' From here on, an invalid date text jumps to the message at L0 instead of being
            ' skipped.
            On Error GoTo L0
            X1 = DataOrigine.Text
            X2 = DatareportOrigine.Text
            ' If ControllaDate rejects the dates, both are set to the day after DataDef and the
            ' load stops. DateSerial rolls the month over, so a DataDef of 31 January gives 1
            ' February. Ripeti is already False, so the rest of the load is not retried on the
            ' next activation.
            If ControllaDate(X1, X2, C_progettorendicontoOrigine, Sede_PassaggioRipartita) = False Then
                MsgBox(S_WrongDate, MsgBoxStyle.Critical)
                DataInizioElaborazione()
                DataOrigine.Text = DateSerial(VB.Year(DataDef), VB.Month(DataDef), VB.Day(DataDef) + 1)
                DatareportOrigine.Text = DateSerial(VB.Year(DataDef), VB.Month(DataDef), VB.Day(DataDef) + 1)
                Exit Sub
            End If
            If VerificaBustePaga() = True Then
                Controlla_BustaPaga = True
            End If
            VisualizzaPrimaRiga()

            ' The balance is Dare minus avere: 150 and 40 give 110. Errors are ignored again, so a
            ' box whose text fails to convert leaves Ip as it was.
            On Error Resume Next
            Ip = 0
            If IsDBNull(CDbl(Dare.Text)) = False Then
                Ip = Dare.Text
            End If

            If IsDBNull(CDbl(avere.Text)) = False Then
                Ip = Ip - avere.Text
            End If

            saldoeuro.Text = FormatNumber(Ip, 2)




            DataOrigine.Focus()
            ' This return keeps the normal path from falling into the error handler below.
            Exit Sub
L0:
            MsgBox(Err.Description, MsgBoxStyle.Critical)
        Else

        End If

    End Sub
End Class
