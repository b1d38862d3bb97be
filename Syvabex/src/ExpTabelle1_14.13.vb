' Copies contact rows and their merge-pair tables from the source database named in
' ApriDbSede.Nome_Db into the target database passed as Nome_Database. It builds each T-SQL
' statement as text in the shared Ssql string and hands it to ImportaInHq1.CreaEseguiSpExport. The
' steps run in a fixed order. First comes a contatti insert whose Where clause is chosen by the
' StringheSedi export flags. Then come two inserts guarded by Not exists on IdContatto, and a
' third that runs only when C_Sede is set. Last, contattiRaggruppa is cleaned and copied, and
' ContattiRaggruppaBadge is copied. The filters also read shared state that is not passed in
' (Id_Stato, ApriDbSede.Stringa and the StringheSedi fragment builders). An error shows a message
' box and execution resumes, so one failing step does not stop the later ones.
Partial Module ExpTabelle1_14

    ''' <summary>
    ''' Nome_Database names the target database and C_Sede the sede id used in every site filter.
    ''' Both are ByRef but neither is assigned here, so the caller's values come back unchanged. The
    ''' routine returns nothing; its effect is the rows written into the target tables.
    ''' </summary>
    Public Sub Export_contatti(ByRef Nome_Database As String, ByRef C_Sede As Double)
        ' Any runtime error jumps to Errore, whose Resume Next continues with the statement after
        ' the one that failed. A failure while building or running one statement is therefore
        ' reported and skipped rather than aborting the whole export.
        On Error GoTo Errore
        ' Clears any error left over from earlier code, so Err.Description in the handler reflects
        ' only failures raised inside this routine.
        Err.Clear()
        ' Ssql is shared state, not a local, so it must be emptied before each statement is built.
        ' Every appended piece starts with vbCrLf, so the finished text begins with a line break,
        ' which SQL Server ignores.
        Ssql = ""
        ' The target table is written with a bracketed three-part name, so the statement works
        ' from whatever database the executing connection has open.
        Ssql = Ssql + vbCrLf + "INSERT INTO [" & Nome_Database & "].[dbo].[contatti] ("
        ' This column list and the Select list below must stay in the same order, column by
        ' column. The insert maps by position, so adding or moving a column in only one list
        ' shifts every value after it into the wrong column.
        Ssql = Ssql + vbCrLf + "NomeSocietà"
        Ssql = Ssql + vbCrLf + " ,Indirizzo"
        Ssql = Ssql + vbCrLf + " ,Città"
        Ssql = Ssql + vbCrLf + " ,StatoOProvincia"
        Ssql = Ssql + vbCrLf + " ,CAP"
        Ssql = Ssql + vbCrLf + " ,IdStato"
        Ssql = Ssql + vbCrLf + " ,TelefonoUfficio"
        Ssql = Ssql + vbCrLf + " ,NumeroFax"
        Ssql = Ssql + vbCrLf + " ,IndirizzoPostaElettronica"
        Ssql = Ssql + vbCrLf + " ,ChiamatoDa"
        Ssql = Ssql + vbCrLf + " ,Note"
        Ssql = Ssql + vbCrLf + " ,Settore1"
        Ssql = Ssql + vbCrLf + " ,Settore2"
        Ssql = Ssql + vbCrLf + " ,Settore3"
        Ssql = Ssql + vbCrLf + " ,IdTipoAnagrafica"
        Ssql = Ssql + vbCrLf + " ,Natoa"
        Ssql = Ssql + vbCrLf + " ,ProvinciaNascita"
        Ssql = Ssql + vbCrLf + " ,Il"
        Ssql = Ssql + vbCrLf + " ,Codicefiscale"
        Ssql = Ssql + vbCrLf + " ,PartitaIva"


        Ssql = Ssql + vbCrLf + " ,ABI"
        Ssql = Ssql + vbCrLf + " ,CAB"
        Ssql = Ssql + vbCrLf + " ,CCORRENTE"
        Ssql = Ssql + vbCrLf + " ,ImpHConsulente"
        Ssql = Ssql + vbCrLf + " ,ImportoMensile"
        Ssql = Ssql + vbCrLf + " ,ProvvigioniPM"
        Ssql = Ssql + vbCrLf + " ,ProvvigioniADV"
        Ssql = Ssql + vbCrLf + " ,DataInContr"
        Ssql = Ssql + vbCrLf + " ,DataScaContr"
        Ssql = Ssql + vbCrLf + " ,IdSede"
        ' IdContatto is copied from the source rather than generated. That is what lets the later
        ' Not exists checks recognise a contact already present in the target by its id.
        Ssql = Ssql + vbCrLf + " ,IdContatto"
        Ssql = Ssql + vbCrLf + " ,ComodoAutoNumberSede"
        Ssql = Ssql + vbCrLf + " ,idSedeLocale"
        Ssql = Ssql + vbCrLf + " ,idpagamento"
        Ssql = Ssql + vbCrLf + " ,IdGruppo"
        Ssql = Ssql + vbCrLf + " ,cin"
        Ssql = Ssql + vbCrLf + " ,Iban"
        Ssql = Ssql + vbCrLf + " ,Bic"
        Ssql = Ssql + vbCrLf + " ,Banca"
        Ssql = Ssql + vbCrLf + " ,Sportello"
        Ssql = Ssql + vbCrLf + " ,Intestatario"
        Ssql = Ssql + vbCrLf + " ,Mnemo"
        Ssql = Ssql + vbCrLf + " ,Sesso"
        Ssql = Ssql + vbCrLf + " ,Badge"
        Ssql = Ssql + vbCrLf + " ,Sito"
        Ssql = Ssql + vbCrLf + " ,Chiuso"
        Ssql = Ssql + vbCrLf + " ,ID_Card "
        Ssql = Ssql + vbCrLf + " , ID_NSSF "
        Ssql = Ssql + vbCrLf + " ,ID_WHI "
        Ssql = Ssql + vbCrLf + " ,I_Proj"

        Ssql = Ssql + vbCrLf + " )"

        ' The Select list mirrors the 50 insert columns above, in the same order.
        Ssql = Ssql + vbCrLf + " Select "
        Ssql = Ssql + vbCrLf + " NomeSocietà"
        Ssql = Ssql + vbCrLf + " ,Indirizzo"
        Ssql = Ssql + vbCrLf + " ,Città"
        Ssql = Ssql + vbCrLf + " ,StatoOProvincia"
        Ssql = Ssql + vbCrLf + " ,CAP"
        Ssql = Ssql + vbCrLf + " ,IdStato"
        Ssql = Ssql + vbCrLf + " ,TelefonoUfficio"
        Ssql = Ssql + vbCrLf + " ,NumeroFax"
        Ssql = Ssql + vbCrLf + " ,IndirizzoPostaElettronica"
        Ssql = Ssql + vbCrLf + " ,ChiamatoDa"
        Ssql = Ssql + vbCrLf + " ,Note"
        Ssql = Ssql + vbCrLf + " ,Settore1"
        Ssql = Ssql + vbCrLf + " ,Settore2"
        Ssql = Ssql + vbCrLf + " ,Settore3"
        Ssql = Ssql + vbCrLf + " ,IdTipoAnagrafica"
        Ssql = Ssql + vbCrLf + " ,Natoa"
        Ssql = Ssql + vbCrLf + " ,ProvinciaNascita"
        Ssql = Ssql + vbCrLf + " ,Il"
        Ssql = Ssql + vbCrLf + " ,Codicefiscale"
        Ssql = Ssql + vbCrLf + " ,PartitaIva"


        Ssql = Ssql + vbCrLf + " ,ABI"
        Ssql = Ssql + vbCrLf + " ,CAB"
        Ssql = Ssql + vbCrLf + " ,CCORRENTE"
        Ssql = Ssql + vbCrLf + " ,ImpHConsulente"
        Ssql = Ssql + vbCrLf + " ,ImportoMensile"
        Ssql = Ssql + vbCrLf + " ,ProvvigioniPM"
        Ssql = Ssql + vbCrLf + " ,ProvvigioniADV"
        Ssql = Ssql + vbCrLf + " ,DataInContr"
        Ssql = Ssql + vbCrLf + " ,DataScaContr"
        Ssql = Ssql + vbCrLf + " ,IdSede"
        Ssql = Ssql + vbCrLf + " ,IdContatto"
        Ssql = Ssql + vbCrLf + " ,ComodoAutoNumberSede"
        Ssql = Ssql + vbCrLf + " ,idSedeLocale"
        Ssql = Ssql + vbCrLf + " ,idpagamento"
        Ssql = Ssql + vbCrLf + " ,IdGruppo"
        Ssql = Ssql + vbCrLf + " ,cin"
        Ssql = Ssql + vbCrLf + " ,Iban"
        Ssql = Ssql + vbCrLf + " ,Bic"
        Ssql = Ssql + vbCrLf + " ,Banca"
        Ssql = Ssql + vbCrLf + " ,Sportello"
        Ssql = Ssql + vbCrLf + " ,Intestatario"
        Ssql = Ssql + vbCrLf + " ,Mnemo"
        Ssql = Ssql + vbCrLf + " ,Sesso"
        Ssql = Ssql + vbCrLf + " ,Badge"
        Ssql = Ssql + vbCrLf + " ,Sito"
        Ssql = Ssql + vbCrLf + " ,Chiuso"
        Ssql = Ssql + vbCrLf + " ,ID_Card "
        Ssql = Ssql + vbCrLf + " , ID_NSSF "
        Ssql = Ssql + vbCrLf + " ,ID_WHI "
        Ssql = Ssql + vbCrLf + " ,I_Proj "

        ' Rows are read from the source database, whose name comes from the shared
        ' ApriDbSede.Nome_Db rather than from a parameter.
        Ssql = Ssql + vbCrLf + " from [" & ApriDbSede.Nome_Db & "].[dbo].[contatti]"
        Ssql = Ssql + vbCrLf + "where "
        ' This parenthesis is closed after the If block, so whichever branch runs adds its whole
        ' condition inside one group.
        Ssql = Ssql + vbCrLf + "(  "
        ' The flags are tested in If/ElseIf order, so only the first true one counts. If both
        ' ExportField and ExportArea are True, only the ExportField filter is used. When no flag
        ' is True, the final Else builds the default filter.
        If StringheSedi.ExportField = True Then

            ' With C_Sede = 12 the group reads "( idsede = 12 )", so only contacts whose own
            ' IdSede matches are copied. Linked-site rows are not included.
            Ssql = Ssql + vbCrLf + " idsede = " & C_Sede

        ElseIf StringheSedi.ExportCountry = True Then
            ' Id_Stato is a shared value, not a parameter, and it is concatenated straight into
            ' the SQL. The fragment is stored in ApriDbSede.Stringa, which keeps this text after
            ' the routine returns.
            ApriDbSede.Stringa = " ([" & ApriDbSede.Nome_Db & "].[dbo].[contatti].[IdStato]=" & Id_Stato & " )"
            ' A contact also matches when its own sede belongs to the country. The correlated
            ' subquery compares the contact's IdSede with elencosedi rows whose IdStato equals
            ' Id_Stato.
            ApriDbSede.Stringa = ApriDbSede.Stringa + vbCrLf + " Or exists (Select IdSede FROM [" & ApriDbSede.Nome_Db & "].[dbo].[elencosedi] A"
            ApriDbSede.Stringa = ApriDbSede.Stringa + vbCrLf + "where  "
            ApriDbSede.Stringa = ApriDbSede.Stringa + vbCrLf + "(A.IdStato = " & Id_Stato & ") And ([" & ApriDbSede.Nome_Db & "].[dbo].[contatti].IdSede = A.idsede))"

            Ssql = Ssql + vbCrLf + ApriDbSede.Stringa
            ' Contacts of C_Sede itself are added whatever their country.
            Ssql = Ssql + vbCrLf + " Or idsede = " & C_Sede
            ' Only when ExportPSlip is False are the extra site fragment and the ContattiSedi link
            ' test added on top of the country filter.
            If StringheSedi.ExportPSlip = False Then

                ' The returned text is appended directly after "idsede = n". It therefore has to
                ' be empty or begin with its own connective, such as Or, to keep the condition
                ' valid.
                Ssql = Ssql + vbCrLf + "" & StringheSedi.StringaSedeExport("Contatti", "idsede", C_Sede)
                ' ContattiSedi is not database-qualified here. It resolves in whatever database
                ' the executing connection is using, while the outer Contatti comes from
                ' ApriDbSede.Nome_Db.
                Ssql = Ssql + vbCrLf + " " & " Or exists (Select IdContatto from ContattiSedi " & " where "
                ' A link row qualifies when its IdSede is 1 or equals C_Sede. With C_Sede = 12
                ' this reads "(IdSede = 1 Or IdSede=12)".
                Ssql = Ssql + vbCrLf + "( " & vbCrLf & " (IdSede = 1 Or  IdSede=" & C_Sede & ")" & vbCrLf & ""

                Ssql = Ssql + vbCrLf + "" & StringheSedi.StringaSedeExport("ContattiSedi", "idsede", C_Sede)
                Ssql = Ssql + vbCrLf + ") "
                ' This correlates the link row to the outer contact and closes both the inner
                ' group and the exists.
                Ssql = Ssql + vbCrLf + " And (Contatti.IdContatto = ContattiSedi.IdContatto))"

            End If
        ElseIf StringheSedi.ExportBranch = True Then
            ' This mode copies only contacts whose own IdSede equals C_Sede, with no fragment and
            ' no ContattiSedi link test.
            Ssql = Ssql + vbCrLf + " (idsede = " & C_Sede & ")"
        ElseIf StringheSedi.ExportArea = True Then
            Ssql = Ssql + vbCrLf & ""

            ' This is the area variant of the default filter. StringaSedeExportAreaGeo takes no
            ' sede argument, so its text cannot depend on C_Sede. The same rule of being appended
            ' right after the idsede test applies.
            Ssql = Ssql + vbCrLf + "  idsede = " & C_Sede & " " & StringheSedi.StringaSedeExportAreaGeo("Contatti", "idsede")
            Ssql = Ssql + vbCrLf + " " & " Or exists (Select IdContatto from ContattiSedi " & " where "
            Ssql = Ssql + vbCrLf + "( " & vbCrLf & " (IdSede = 1 Or  IdSede=" & C_Sede & ")" & vbCrLf & ""

            Ssql = Ssql + vbCrLf + "" & StringheSedi.StringaSedeExportAreaGeo("ContattiSedi", "idsede")
            Ssql = Ssql + vbCrLf + ") "
            Ssql = Ssql + vbCrLf + " And (Contatti.IdContatto = ContattiSedi.IdContatto))"


        Else
            Ssql = Ssql + vbCrLf & ""
            ' This is the default filter: the contact's own sede, plus the StringaSedeExport
            ' fragment, plus any contact linked in ContattiSedi to sede 1 or C_Sede.
            Ssql = Ssql + vbCrLf + "" & " idsede = " & C_Sede
            Ssql = Ssql + vbCrLf + "" & StringheSedi.StringaSedeExport("Contatti", "idsede", C_Sede)
            Ssql = Ssql + vbCrLf + " " & " Or exists (Select IdContatto from ContattiSedi " & " where "
            Ssql = Ssql + vbCrLf + "( " & vbCrLf & " (IdSede = 1 Or IdSede=" & C_Sede & ")" & vbCrLf & ""

            Ssql = Ssql + vbCrLf + "" & StringheSedi.StringaSedeExport("ContattiSedi", "idsede", C_Sede)
            Ssql = Ssql + vbCrLf + ") "
            Ssql = Ssql + vbCrLf + " And (Contatti.IdContatto = ContattiSedi.IdContatto))"

        End If

        ' Closes the group opened after "where", so the Where clause is complete whichever branch
        ' ran.
        Ssql = Ssql + vbCrLf + ")"

        ' This first insert has no Not exists test against the target table. The three later
        ' contatti inserts do, and they skip any contact this step has already written.
        Call ImportaInHq1.CreaEseguiSpExport(Ssql)

        ' Ssql is cleared again so the next statement does not carry the previous text.
        Ssql = ""

        Ssql = Ssql + vbCrLf + "INSERT INTO [" & Nome_Database & "].[dbo].[contatti] ("

        Ssql = Ssql + vbCrLf + "NomeSocietà"
        Ssql = Ssql + vbCrLf + " ,Indirizzo"
        Ssql = Ssql + vbCrLf + " ,Città"
        Ssql = Ssql + vbCrLf + " ,StatoOProvincia"
        Ssql = Ssql + vbCrLf + " ,CAP"
        Ssql = Ssql + vbCrLf + " ,IdStato"
        Ssql = Ssql + vbCrLf + " ,TelefonoUfficio"
        Ssql = Ssql + vbCrLf + " ,NumeroFax"
        Ssql = Ssql + vbCrLf + " ,IndirizzoPostaElettronica"
        Ssql = Ssql + vbCrLf + " ,ChiamatoDa"
        Ssql = Ssql + vbCrLf + " ,Note"
        Ssql = Ssql + vbCrLf + " ,Settore1"
        Ssql = Ssql + vbCrLf + " ,Settore2"
        Ssql = Ssql + vbCrLf + " ,Settore3"
        Ssql = Ssql + vbCrLf + " ,IdTipoAnagrafica"
        Ssql = Ssql + vbCrLf + " ,Natoa"
        Ssql = Ssql + vbCrLf + " ,ProvinciaNascita"
        Ssql = Ssql + vbCrLf + " ,Il"
        Ssql = Ssql + vbCrLf + " ,Codicefiscale"
        Ssql = Ssql + vbCrLf + " ,PartitaIva"


        Ssql = Ssql + vbCrLf + " ,ABI"
        Ssql = Ssql + vbCrLf + " ,CAB"
        Ssql = Ssql + vbCrLf + " ,CCORRENTE"
        Ssql = Ssql + vbCrLf + " ,ImpHConsulente"
        Ssql = Ssql + vbCrLf + " ,ImportoMensile"
        Ssql = Ssql + vbCrLf + " ,ProvvigioniPM"
        Ssql = Ssql + vbCrLf + " ,ProvvigioniADV"
        Ssql = Ssql + vbCrLf + " ,DataInContr"
        Ssql = Ssql + vbCrLf + " ,DataScaContr"
        Ssql = Ssql + vbCrLf + " ,IdSede"
        Ssql = Ssql + vbCrLf + " ,IdContatto"
        Ssql = Ssql + vbCrLf + " ,ComodoAutoNumberSede"
        Ssql = Ssql + vbCrLf + " ,idSedeLocale"
        Ssql = Ssql + vbCrLf + " ,idpagamento"
        Ssql = Ssql + vbCrLf + " ,IdGruppo"
        Ssql = Ssql + vbCrLf + " ,cin"
        Ssql = Ssql + vbCrLf + " ,Iban"
        Ssql = Ssql + vbCrLf + " ,Bic"
        Ssql = Ssql + vbCrLf + " ,Banca"
        Ssql = Ssql + vbCrLf + " ,Sportello"
        Ssql = Ssql + vbCrLf + " ,Intestatario"
        Ssql = Ssql + vbCrLf + " ,Mnemo"
        Ssql = Ssql + vbCrLf + " ,Sesso"
        Ssql = Ssql + vbCrLf + " ,Badge"
        Ssql = Ssql + vbCrLf + " ,Sito"
        Ssql = Ssql + vbCrLf + " ,Chiuso"
        Ssql = Ssql + vbCrLf + " ,ID_Card "
        Ssql = Ssql + vbCrLf + " , ID_NSSF "
        Ssql = Ssql + vbCrLf + " ,ID_WHI "
        Ssql = Ssql + vbCrLf + " ,I_Proj"

        Ssql = Ssql + vbCrLf + " )"

        Ssql = Ssql + vbCrLf + " Select "
        Ssql = Ssql + vbCrLf + " NomeSocietà"
        Ssql = Ssql + vbCrLf + " ,Indirizzo"
        Ssql = Ssql + vbCrLf + " ,Città"
        Ssql = Ssql + vbCrLf + " ,StatoOProvincia"
        Ssql = Ssql + vbCrLf + " ,CAP"
        Ssql = Ssql + vbCrLf + " ,IdStato"
        Ssql = Ssql + vbCrLf + " ,TelefonoUfficio"
        Ssql = Ssql + vbCrLf + " ,NumeroFax"
        Ssql = Ssql + vbCrLf + " ,IndirizzoPostaElettronica"
        Ssql = Ssql + vbCrLf + " ,ChiamatoDa"
        Ssql = Ssql + vbCrLf + " ,Note"
        Ssql = Ssql + vbCrLf + " ,Settore1"
        Ssql = Ssql + vbCrLf + " ,Settore2"
        Ssql = Ssql + vbCrLf + " ,Settore3"
        Ssql = Ssql + vbCrLf + " ,IdTipoAnagrafica"
        Ssql = Ssql + vbCrLf + " ,Natoa"
        Ssql = Ssql + vbCrLf + " ,ProvinciaNascita"
        Ssql = Ssql + vbCrLf + " ,Il"
        Ssql = Ssql + vbCrLf + " ,Codicefiscale"
        Ssql = Ssql + vbCrLf + " ,PartitaIva"
        Ssql = Ssql + vbCrLf + " ,ABI"
        Ssql = Ssql + vbCrLf + " ,CAB"
        Ssql = Ssql + vbCrLf + " ,CCORRENTE"
        Ssql = Ssql + vbCrLf + " ,ImpHConsulente"
        Ssql = Ssql + vbCrLf + " ,ImportoMensile"
        Ssql = Ssql + vbCrLf + " ,ProvvigioniPM"
        Ssql = Ssql + vbCrLf + " ,ProvvigioniADV"
        Ssql = Ssql + vbCrLf + " ,DataInContr"
        Ssql = Ssql + vbCrLf + " ,DataScaContr"
        Ssql = Ssql + vbCrLf + " ,IdSede"
        Ssql = Ssql + vbCrLf + " ,IdContatto"
        Ssql = Ssql + vbCrLf + " ,ComodoAutoNumberSede"
        Ssql = Ssql + vbCrLf + " ,idSedeLocale"
        Ssql = Ssql + vbCrLf + " ,idpagamento"
        Ssql = Ssql + vbCrLf + " ,IdGruppo"
        Ssql = Ssql + vbCrLf + " ,cin"
        Ssql = Ssql + vbCrLf + " ,Iban"
        Ssql = Ssql + vbCrLf + " ,Bic"
        Ssql = Ssql + vbCrLf + " ,Banca"
        Ssql = Ssql + vbCrLf + " ,Sportello"
        Ssql = Ssql + vbCrLf + " ,Intestatario"
        Ssql = Ssql + vbCrLf + " ,Mnemo"
        Ssql = Ssql + vbCrLf + " ,Sesso"
        Ssql = Ssql + vbCrLf + " ,Badge"
        Ssql = Ssql + vbCrLf + " ,Sito"
        Ssql = Ssql + vbCrLf + " ,Chiuso"
        Ssql = Ssql + vbCrLf + " ,ID_Card "
        Ssql = Ssql + vbCrLf + " , ID_NSSF "
        Ssql = Ssql + vbCrLf + " ,ID_WHI "
        Ssql = Ssql + vbCrLf + " ,I_Proj "
        Ssql = Ssql + vbCrLf + " from [" & ApriDbSede.Nome_Db & "].[dbo].[contatti]"
        Ssql = Ssql + vbCrLf + "where "
        ' This second insert selects source contacts whose IdContatto appears in the target
        ' database's PartitaDoppia table. These can be contacts outside the site filter used
        ' above.
        Ssql = Ssql + vbCrLf + " " & " Exists ( Select idContatto  "
        Ssql = Ssql + vbCrLf + " from [" & Nome_Database & "].[dbo].[PartitaDoppia]"
        Ssql = Ssql + vbCrLf + "where "
        Ssql = Ssql + vbCrLf + " " & " IdContatto = [" & ApriDbSede.Nome_Db & "].[dbo].[Contatti].idContatto"
        Ssql = Ssql + vbCrLf + ")"
        ' Skips contacts already in the target, including those just copied by the first insert.
        ' This keeps a contact that passes both filters from being inserted twice.
        Ssql = Ssql + vbCrLf + " " & "And   (Not exists (Select IdContatto from [" & Nome_Database & "].[dbo].[Contatti]   "
        Ssql = Ssql + vbCrLf + " " & "            where  (IdContatto = [" & ApriDbSede.Nome_Db & "].[dbo].[contatti].IdContatto)) "
        Ssql = Ssql + vbCrLf + ")"

        ' Runs the PartitaDoppia-by-id insert before the badge-based one, so a contact matched
        ' both ways is copied here and then skipped by the next step.
        Call ImportaInHq1.CreaEseguiSpExport(Ssql)

        Ssql = ""

        Ssql = Ssql + vbCrLf + "INSERT INTO [" & Nome_Database & "].[dbo].[contatti] ("

        Ssql = Ssql + vbCrLf + "NomeSocietà"
        Ssql = Ssql + vbCrLf + " ,Indirizzo"
        Ssql = Ssql + vbCrLf + " ,Città"
        Ssql = Ssql + vbCrLf + " ,StatoOProvincia"
        Ssql = Ssql + vbCrLf + " ,CAP"
        Ssql = Ssql + vbCrLf + " ,IdStato"
        Ssql = Ssql + vbCrLf + " ,TelefonoUfficio"
        Ssql = Ssql + vbCrLf + " ,NumeroFax"
        Ssql = Ssql + vbCrLf + " ,IndirizzoPostaElettronica"
        Ssql = Ssql + vbCrLf + " ,ChiamatoDa"
        Ssql = Ssql + vbCrLf + " ,Note"
        Ssql = Ssql + vbCrLf + " ,Settore1"
        Ssql = Ssql + vbCrLf + " ,Settore2"
        Ssql = Ssql + vbCrLf + " ,Settore3"
        Ssql = Ssql + vbCrLf + " ,IdTipoAnagrafica"
        Ssql = Ssql + vbCrLf + " ,Natoa"
        Ssql = Ssql + vbCrLf + " ,ProvinciaNascita"
        Ssql = Ssql + vbCrLf + " ,Il"
        Ssql = Ssql + vbCrLf + " ,Codicefiscale"
        Ssql = Ssql + vbCrLf + " ,PartitaIva"

        Ssql = Ssql + vbCrLf + " ,ABI"
        Ssql = Ssql + vbCrLf + " ,CAB"
        Ssql = Ssql + vbCrLf + " ,CCORRENTE"
        Ssql = Ssql + vbCrLf + " ,ImpHConsulente"
        Ssql = Ssql + vbCrLf + " ,ImportoMensile"
        Ssql = Ssql + vbCrLf + " ,ProvvigioniPM"
        Ssql = Ssql + vbCrLf + " ,ProvvigioniADV"
        Ssql = Ssql + vbCrLf + " ,DataInContr"
        Ssql = Ssql + vbCrLf + " ,DataScaContr"
        Ssql = Ssql + vbCrLf + " ,IdSede"
        Ssql = Ssql + vbCrLf + " ,IdContatto"
        Ssql = Ssql + vbCrLf + " ,ComodoAutoNumberSede"
        Ssql = Ssql + vbCrLf + " ,idSedeLocale"
        Ssql = Ssql + vbCrLf + " ,idpagamento"
        Ssql = Ssql + vbCrLf + " ,IdGruppo"
        Ssql = Ssql + vbCrLf + " ,cin"
        Ssql = Ssql + vbCrLf + " ,Iban"
        Ssql = Ssql + vbCrLf + " ,Bic"
        Ssql = Ssql + vbCrLf + " ,Banca"
        Ssql = Ssql + vbCrLf + " ,Sportello"
        Ssql = Ssql + vbCrLf + " ,Intestatario"
        Ssql = Ssql + vbCrLf + " ,Mnemo"
        Ssql = Ssql + vbCrLf + " ,Sesso"
        Ssql = Ssql + vbCrLf + " ,Badge"
        Ssql = Ssql + vbCrLf + " ,Sito"
        Ssql = Ssql + vbCrLf + " ,Chiuso"
        Ssql = Ssql + vbCrLf + " ,ID_Card "
        Ssql = Ssql + vbCrLf + " , ID_NSSF "
        Ssql = Ssql + vbCrLf + " ,ID_WHI "
        Ssql = Ssql + vbCrLf + " ,I_Proj"

        Ssql = Ssql + vbCrLf + " )"

        Ssql = Ssql + vbCrLf + " Select "
        Ssql = Ssql + vbCrLf + " NomeSocietà"
        Ssql = Ssql + vbCrLf + " ,Indirizzo"
        Ssql = Ssql + vbCrLf + " ,Città"
        Ssql = Ssql + vbCrLf + " ,StatoOProvincia"
        Ssql = Ssql + vbCrLf + " ,CAP"
        Ssql = Ssql + vbCrLf + " ,IdStato"
        Ssql = Ssql + vbCrLf + " ,TelefonoUfficio"
        Ssql = Ssql + vbCrLf + " ,NumeroFax"
        Ssql = Ssql + vbCrLf + " ,IndirizzoPostaElettronica"
        Ssql = Ssql + vbCrLf + " ,ChiamatoDa"
        Ssql = Ssql + vbCrLf + " ,Note"
        Ssql = Ssql + vbCrLf + " ,Settore1"
        Ssql = Ssql + vbCrLf + " ,Settore2"
        Ssql = Ssql + vbCrLf + " ,Settore3"
        Ssql = Ssql + vbCrLf + " ,IdTipoAnagrafica"
        Ssql = Ssql + vbCrLf + " ,Natoa"
        Ssql = Ssql + vbCrLf + " ,ProvinciaNascita"
        Ssql = Ssql + vbCrLf + " ,Il"
        Ssql = Ssql + vbCrLf + " ,Codicefiscale"
        Ssql = Ssql + vbCrLf + " ,PartitaIva"


        Ssql = Ssql + vbCrLf + " ,ABI"
        Ssql = Ssql + vbCrLf + " ,CAB"
        Ssql = Ssql + vbCrLf + " ,CCORRENTE"
        Ssql = Ssql + vbCrLf + " ,ImpHConsulente"
        Ssql = Ssql + vbCrLf + " ,ImportoMensile"
        Ssql = Ssql + vbCrLf + " ,ProvvigioniPM"
        Ssql = Ssql + vbCrLf + " ,ProvvigioniADV"
        Ssql = Ssql + vbCrLf + " ,DataInContr"
        Ssql = Ssql + vbCrLf + " ,DataScaContr"
        Ssql = Ssql + vbCrLf + " ,IdSede"
        Ssql = Ssql + vbCrLf + " ,IdContatto"
        Ssql = Ssql + vbCrLf + " ,ComodoAutoNumberSede"
        Ssql = Ssql + vbCrLf + " ,idSedeLocale"
        Ssql = Ssql + vbCrLf + " ,idpagamento"
        Ssql = Ssql + vbCrLf + " ,IdGruppo"
        Ssql = Ssql + vbCrLf + " ,cin"
        Ssql = Ssql + vbCrLf + " ,Iban"
        Ssql = Ssql + vbCrLf + " ,Bic"
        Ssql = Ssql + vbCrLf + " ,Banca"
        Ssql = Ssql + vbCrLf + " ,Sportello"
        Ssql = Ssql + vbCrLf + " ,Intestatario"
        Ssql = Ssql + vbCrLf + " ,Mnemo"
        Ssql = Ssql + vbCrLf + " ,Sesso"
        Ssql = Ssql + vbCrLf + " ,Badge"
        Ssql = Ssql + vbCrLf + " ,Sito"
        Ssql = Ssql + vbCrLf + " ,Chiuso"
        Ssql = Ssql + vbCrLf + " ,ID_Card "
        Ssql = Ssql + vbCrLf + " , ID_NSSF "
        Ssql = Ssql + vbCrLf + " ,ID_WHI "
        Ssql = Ssql + vbCrLf + " ,I_Proj "
        Ssql = Ssql + vbCrLf + " from [" & ApriDbSede.Nome_Db & "].[dbo].[contatti]"
        Ssql = Ssql + vbCrLf + "where "
        ' This third insert matches on Badge instead of IdContatto, and the PartitaDoppia table is
        ' read from the target database. A contact whose Badge is NULL cannot match, because NULL
        ' = NULL is not true in SQL.
        Ssql = Ssql + vbCrLf + " " & "Exists ( Select Badge  "
        Ssql = Ssql + vbCrLf + " " & "        from [" & Nome_Database & "].[dbo].[PartitaDoppia]"
        Ssql = Ssql + vbCrLf + " " & "        where "
        Ssql = Ssql + vbCrLf + " " & "        Badge = [" & ApriDbSede.Nome_Db & "].[dbo].[Contatti].Badge"
        Ssql = Ssql + vbCrLf + "  )"
        ' This uses the same IdContatto guard as the previous insert, so contacts copied by any
        ' earlier step are skipped.
        Ssql = Ssql + vbCrLf + " " & "And   (Not exists (Select IdContatto from [" & Nome_Database & "].[dbo].[Contatti]   "
        Ssql = Ssql + vbCrLf + " " & "            where  (IdContatto = [" & ApriDbSede.Nome_Db & "].[dbo].[contatti].IdContatto)) "
        Ssql = Ssql + vbCrLf + ")"

        Call ImportaInHq1.CreaEseguiSpExport(Ssql)


        ' The last contatti insert runs only when IsNothing.IsNt returns False for C_Sede.
        ' Otherwise nothing from this step is written.
        If IsNothing.IsNt(C_Sede) = False Then

            Ssql = ""

            Ssql = Ssql + vbCrLf + "INSERT INTO [" & Nome_Database & "].[dbo].[contatti] ("

            Ssql = Ssql + vbCrLf + "NomeSocietà"
            Ssql = Ssql + vbCrLf + " ,Indirizzo"
            Ssql = Ssql + vbCrLf + " ,Città"
            Ssql = Ssql + vbCrLf + " ,StatoOProvincia"
            Ssql = Ssql + vbCrLf + " ,CAP"
            Ssql = Ssql + vbCrLf + " ,IdStato"
            Ssql = Ssql + vbCrLf + " ,TelefonoUfficio"
            Ssql = Ssql + vbCrLf + " ,NumeroFax"
            Ssql = Ssql + vbCrLf + " ,IndirizzoPostaElettronica"
            Ssql = Ssql + vbCrLf + " ,ChiamatoDa"
            Ssql = Ssql + vbCrLf + " ,Note"
            Ssql = Ssql + vbCrLf + " ,Settore1"
            Ssql = Ssql + vbCrLf + " ,Settore2"
            Ssql = Ssql + vbCrLf + " ,Settore3"
            Ssql = Ssql + vbCrLf + " ,IdTipoAnagrafica"
            Ssql = Ssql + vbCrLf + " ,Natoa"
            Ssql = Ssql + vbCrLf + " ,ProvinciaNascita"
            Ssql = Ssql + vbCrLf + " ,Il"
            Ssql = Ssql + vbCrLf + " ,Codicefiscale"
            Ssql = Ssql + vbCrLf + " ,PartitaIva"

            Ssql = Ssql + vbCrLf + " ,ABI"
            Ssql = Ssql + vbCrLf + " ,CAB"
            Ssql = Ssql + vbCrLf + " ,CCORRENTE"
            Ssql = Ssql + vbCrLf + " ,ImpHConsulente"
            Ssql = Ssql + vbCrLf + " ,ImportoMensile"
            Ssql = Ssql + vbCrLf + " ,ProvvigioniPM"
            Ssql = Ssql + vbCrLf + " ,ProvvigioniADV"
            Ssql = Ssql + vbCrLf + " ,DataInContr"
            Ssql = Ssql + vbCrLf + " ,DataScaContr"
            Ssql = Ssql + vbCrLf + " ,IdSede"
            Ssql = Ssql + vbCrLf + " ,IdContatto"
            Ssql = Ssql + vbCrLf + " ,ComodoAutoNumberSede"
            Ssql = Ssql + vbCrLf + " ,idSedeLocale"
            Ssql = Ssql + vbCrLf + " ,idpagamento"
            Ssql = Ssql + vbCrLf + " ,IdGruppo"
            Ssql = Ssql + vbCrLf + " ,cin"
            Ssql = Ssql + vbCrLf + " ,Iban"
            Ssql = Ssql + vbCrLf + " ,Bic"
            Ssql = Ssql + vbCrLf + " ,Banca"
            Ssql = Ssql + vbCrLf + " ,Sportello"
            Ssql = Ssql + vbCrLf + " ,Intestatario"
            Ssql = Ssql + vbCrLf + " ,Mnemo"
            Ssql = Ssql + vbCrLf + " ,Sesso"
            Ssql = Ssql + vbCrLf + " ,Badge"
            Ssql = Ssql + vbCrLf + " ,Sito"
            Ssql = Ssql + vbCrLf + " ,Chiuso"
            Ssql = Ssql + vbCrLf + " ,ID_Card "
            Ssql = Ssql + vbCrLf + " , ID_NSSF "
            Ssql = Ssql + vbCrLf + " ,ID_WHI "
            Ssql = Ssql + vbCrLf + " ,I_Proj"

            Ssql = Ssql + vbCrLf + " )"

            Ssql = Ssql + vbCrLf + " Select "
            Ssql = Ssql + vbCrLf + " NomeSocietà"
            Ssql = Ssql + vbCrLf + " ,Indirizzo"
            Ssql = Ssql + vbCrLf + " ,Città"
            Ssql = Ssql + vbCrLf + " ,StatoOProvincia"
            Ssql = Ssql + vbCrLf + " ,CAP"
            Ssql = Ssql + vbCrLf + " ,IdStato"
            Ssql = Ssql + vbCrLf + " ,TelefonoUfficio"
            Ssql = Ssql + vbCrLf + " ,NumeroFax"
            Ssql = Ssql + vbCrLf + " ,IndirizzoPostaElettronica"
            Ssql = Ssql + vbCrLf + " ,ChiamatoDa"
            Ssql = Ssql + vbCrLf + " ,Note"
            Ssql = Ssql + vbCrLf + " ,Settore1"
            Ssql = Ssql + vbCrLf + " ,Settore2"
            Ssql = Ssql + vbCrLf + " ,Settore3"
            Ssql = Ssql + vbCrLf + " ,IdTipoAnagrafica"
            Ssql = Ssql + vbCrLf + " ,Natoa"
            Ssql = Ssql + vbCrLf + " ,ProvinciaNascita"
            Ssql = Ssql + vbCrLf + " ,Il"
            Ssql = Ssql + vbCrLf + " ,Codicefiscale"
            Ssql = Ssql + vbCrLf + " ,PartitaIva"


            Ssql = Ssql + vbCrLf + " ,ABI"
            Ssql = Ssql + vbCrLf + " ,CAB"
            Ssql = Ssql + vbCrLf + " ,CCORRENTE"
            Ssql = Ssql + vbCrLf + " ,ImpHConsulente"
            Ssql = Ssql + vbCrLf + " ,ImportoMensile"
            Ssql = Ssql + vbCrLf + " ,ProvvigioniPM"
            Ssql = Ssql + vbCrLf + " ,ProvvigioniADV"
            Ssql = Ssql + vbCrLf + " ,DataInContr"
            Ssql = Ssql + vbCrLf + " ,DataScaContr"
            Ssql = Ssql + vbCrLf + " ,IdSede"
            Ssql = Ssql + vbCrLf + " ,IdContatto"
            Ssql = Ssql + vbCrLf + " ,ComodoAutoNumberSede"
            Ssql = Ssql + vbCrLf + " ,idSedeLocale"
            Ssql = Ssql + vbCrLf + " ,idpagamento"
            Ssql = Ssql + vbCrLf + " ,IdGruppo"
            Ssql = Ssql + vbCrLf + " ,cin"
            Ssql = Ssql + vbCrLf + " ,Iban"
            Ssql = Ssql + vbCrLf + " ,Bic"
            Ssql = Ssql + vbCrLf + " ,Banca"
            Ssql = Ssql + vbCrLf + " ,Sportello"
            Ssql = Ssql + vbCrLf + " ,Intestatario"
            Ssql = Ssql + vbCrLf + " ,Mnemo"
            Ssql = Ssql + vbCrLf + " ,Sesso"
            Ssql = Ssql + vbCrLf + " ,Badge"
            Ssql = Ssql + vbCrLf + " ,Sito"
            Ssql = Ssql + vbCrLf + " ,Chiuso"
            Ssql = Ssql + vbCrLf + " ,ID_Card "
            Ssql = Ssql + vbCrLf + " , ID_NSSF "
            Ssql = Ssql + vbCrLf + " ,ID_WHI "
            Ssql = Ssql + vbCrLf + " ,I_Proj "
            Ssql = Ssql + vbCrLf + " from [" & ApriDbSede.Nome_Db & "].[dbo].[contatti]"
            Ssql = Ssql + vbCrLf + "where "
            ' Here ContattiSedi is read with a three-part name from the source database. Any
            ' contact linked there to sede 1 or to C_Sede qualifies, with no extra fragment.
            Ssql = Ssql + vbCrLf + " " & "exists (Select IdContatto from [" & ApriDbSede.Nome_Db & "].[dbo].[ContattiSedi]   "
            Ssql = Ssql + vbCrLf + " " & "            where  ( IdSede = 1 Or  IdSede=" & C_Sede & ")"
            Ssql = Ssql + vbCrLf + " " & "            And ( IdContatto = [" & ApriDbSede.Nome_Db & "].[dbo].[contatti].IdContatto) ) "
            ' This guard lets the step add only linked contacts that none of the three earlier
            ' inserts has already copied.
            Ssql = Ssql + vbCrLf + " " & "And   (Not exists (Select IdContatto from [" & Nome_Database & "].[dbo].[Contatti]   "
            Ssql = Ssql + vbCrLf + " " & "            where  (IdContatto = [" & ApriDbSede.Nome_Db & "].[dbo].[contatti].IdContatto)) "
            Ssql = Ssql + vbCrLf + ")"

            ' The routine does not check the result of this call; it goes straight on to the
            ' merge-pair tables. Only an error raised back into it reaches the handler.
            Call ImportaInHq1.CreaEseguiSpExport(Ssql)


        End If

        ' These three deletes run before the branch rows are copied in below. They only touch rows
        ' already in the head-office table; the rows copied next are filtered the same way.
        Ssql = ""
        ' Removes target pairs that point a contact to itself. Such a pair would merge a contact
        ' into itself.
        Ssql = Ssql + vbCrLf + " DELETE "
        Ssql = Ssql + vbCrLf + " " & "from [" & Nome_Database & "].[dbo].[contattiRaggruppa]"
        Ssql = Ssql + vbCrLf + "where idCancella=IdNuovo"
        Call ImportaInHq1.CreaEseguiSpExport(Ssql)

        Ssql = ""
        Ssql = Ssql + vbCrLf + " DELETE "
        Ssql = Ssql + vbCrLf + " " & "from [" & Nome_Database & "].[dbo].[contattiRaggruppa]"
        ' Removes target pairs whose idCancella is 0.
        Ssql = Ssql + vbCrLf + "where idCancella=0"
        Call ImportaInHq1.CreaEseguiSpExport(Ssql)

        Ssql = ""
        Ssql = Ssql + vbCrLf + " DELETE "
        Ssql = Ssql + vbCrLf + " " & "from [" & Nome_Database & "].[dbo].[contattiRaggruppa]"
        ' The "Is null" test is needed because "Not IdNuovo>0" evaluates to unknown for a NULL
        ' IdNuovo, and a Where clause drops unknown rows. Without it, NULL rows would stay.
        Ssql = Ssql + vbCrLf + "where Not IdNuovo>0 Or idNuovo Is null"

        Call ImportaInHq1.CreaEseguiSpExport(Ssql)

        Ssql = ""

        Ssql = Ssql + vbCrLf + "INSERT INTO [" & Nome_Database & "].[dbo].[ContattiRaggruppa] ("
        Ssql = Ssql + vbCrLf + " idCancella"
        Ssql = Ssql + vbCrLf + ", IdNuovo"

        Ssql = Ssql + vbCrLf + ")"
        Ssql = Ssql + vbCrLf + " Select"
        Ssql = Ssql + vbCrLf + " idCancella"
        Ssql = Ssql + vbCrLf + " ,IdNuovo"
        ' Branch rows are copied with the same conditions as the deletes above, and no check
        ' against pairs already in the head-office table.
        Ssql = Ssql + vbCrLf + " from [" & ApriDbSede.Nome_Db & "].[dbo].[contattiRaggruppa]"
        ' Worked cases: (idCancella 7, IdNuovo 7) is skipped, (0, 5) is skipped and (3, 0) is
        ' skipped. (NULL, 5) and (3, 5) are copied. A NULL idCancella passes only through the
        ' explicit Is null test, because the <> comparisons are unknown for NULL.
        Ssql = Ssql + vbCrLf + "where IdNuovo>0 And (idCancella Is null Or (idCancella<>IdNuovo And idCancella<>0))"

        Call ImportaInHq1.CreaEseguiSpExport(Ssql)

        Ssql = ""

        ' Badge pairs are copied from the source with no Where clause and no existence check
        ' against the target, unlike the contatti inserts. Every source row is appended each time
        ' this runs.
        Ssql = Ssql + vbCrLf + "INSERT INTO [" & Nome_Database & "].[dbo].[ContattiRaggruppaBadge] ("
        Ssql = Ssql + vbCrLf + "  BadgeCancella "
        Ssql = Ssql + vbCrLf + " , BadgeNuovo "
        Ssql = Ssql + vbCrLf + " ) "
        Ssql = Ssql + vbCrLf + " Select"
        Ssql = Ssql + vbCrLf + "  BadgeCancella "
        Ssql = Ssql + vbCrLf + " , BadgeNuovo "

        Ssql = Ssql + vbCrLf + " from [" & ApriDbSede.Nome_Db & "].[dbo].[ContattiRaggruppaBadge]"

        Call ImportaInHq1.CreaEseguiSpExport(Ssql)


        ' Leaves before the Errore label, so the handler runs only when an error has actually
        ' jumped there.
        Exit Sub
Errore:
        ' Shows the error text to the user. Resume Next then continues with the statement after
        ' the failing one, so the remaining statements still run after the message is dismissed.
        MsgBox(Err.Description)
        Resume Next
    End Sub
End Module
