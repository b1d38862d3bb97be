' Copies payroll slip headers, their payment lines and exchange-rate tables from the source
' database named by ApriDbSede.Nome_Db into the target database passed as Nome_Database, one table
' per public Sub. Each Sub rebuilds the shared Ssql string as an INSERT ... SELECT with matching
' column lists on both sides and passes it to CreaEseguiSpExport to run. Only slip headers are
' filtered by office. The payment and rate tables are filtered by whether a parent row already
' exists in the target, so the target's BusteTesta and Progetti must be filled before those
' exports run. Errors are shown in a message box, and execution resumes at the following
' statement.
Imports ADODB
Partial Module ExpTabelle1_14

    ''' <summary>
    ''' Selects source slip headers linked to office C_Sede through IdSedeAmm, IdSedeLocale or
    ''' IdSede. The StringheSedi flags and CondividiSedi can widen this with geographic-area rules,
    ''' and a partitadoppia row can also link a slip. The result can be trimmed to slips after the
    ''' balance date. C_Sede is concatenated as text, so a whole value such as 12 appears in the SQL
    ''' as 12.
    ''' </summary>
    Public Sub Export_bustetesta(ByRef Nome_Database As String, ByRef C_Sede As Double)

        ' The handler at errh ends with Resume Next, so a failure below shows its message and
        ' execution continues at the statement after the one that failed.
        On Error GoTo errh

        Err.Clear()


        ' Ssql is shared outside this Sub, so it must be reset before building; the vbCrLf added
        ' by each append is only whitespace to the server.
        Ssql = ""
        ' This column list and the SELECT list below must keep the same order and count, because
        ' INSERT ... SELECT pairs columns by position, not by name.
        Ssql = Ssql & vbCrLf & "INSERT INTO [" & Nome_Database & "].[dbo].[bustetesta] ("
        Ssql = Ssql & vbCrLf & "IDContatto"
        Ssql = Ssql & vbCrLf & " ,Debito_Credito"
        Ssql = Ssql & vbCrLf & " ,DataBusta"
        Ssql = Ssql & vbCrLf & " ,DataPagamento"
        Ssql = Ssql & vbCrLf & " ,IdSede"
        Ssql = Ssql & vbCrLf & " ,IdValuta"
        Ssql = Ssql & vbCrLf & " ,NumeroTransazione"
        Ssql = Ssql & vbCrLf & " ,InpsDipendente"
        Ssql = Ssql & vbCrLf & " ,InailDipendente"
        Ssql = Ssql & vbCrLf & " ,InpsDatore"
        Ssql = Ssql & vbCrLf & " ,InailDatore"
        Ssql = Ssql & vbCrLf & " ,DetrazioneIrpef"
        Ssql = Ssql & vbCrLf & " ,ConguaglioIrpef"
        Ssql = Ssql & vbCrLf & " ,Debito_CreditoConguaglio"
        Ssql = Ssql & vbCrLf & " ,IrpefLorda"
        Ssql = Ssql & vbCrLf & " ,AltreTrattenute"
        Ssql = Ssql & vbCrLf & " ,Acconti"
        Ssql = Ssql & vbCrLf & " ,IdBusta"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"
        Ssql = Ssql & vbCrLf & " ,IdProgetto"
        Ssql = Ssql & vbCrLf & " ,DataReport"
        Ssql = Ssql & vbCrLf & " ,AccontiPagamenti"
        Ssql = Ssql & vbCrLf & " ,Donazione"
        Ssql = Ssql & vbCrLf & " ,NettoInBusta"
        Ssql = Ssql & vbCrLf & " ,IrpefNetta"
        Ssql = Ssql & vbCrLf & " ,AddRegionale"
        Ssql = Ssql & vbCrLf & " ,AddComunale"
        Ssql = Ssql & vbCrLf & " ,ArrPrecedente"
        Ssql = Ssql & vbCrLf & " ,ArrAttuale"
        Ssql = Ssql & vbCrLf & " ,IdSedeAmm"
        Ssql = Ssql & vbCrLf & " ,Oneri0"
        Ssql = Ssql & vbCrLf & " ,Oneri1"
        Ssql = Ssql & vbCrLf & " ,Oneri2"
        Ssql = Ssql & vbCrLf & " ,Oneri3"
        Ssql = Ssql & vbCrLf & " ,Oneri4"
        Ssql = Ssql & vbCrLf & " ,OneriOng0"
        Ssql = Ssql & vbCrLf & " ,OneriOng1"
        Ssql = Ssql & vbCrLf & " ,OneriOng2"
        Ssql = Ssql & vbCrLf & " ,OneriOng3"
        Ssql = Ssql & vbCrLf & " ,OneriOng4"
        Ssql = Ssql & vbCrLf & " ,ImponibileInps"
        Ssql = Ssql & vbCrLf & " ,ImponibileInail"
        Ssql = Ssql & vbCrLf & " ,AlInps"
        Ssql = Ssql & vbCrLf & " ,AlInail"
        Ssql = Ssql & vbCrLf & " )"


        Ssql = Ssql & vbCrLf & " SELECT "


        Ssql = Ssql & vbCrLf & "IDContatto"
        Ssql = Ssql & vbCrLf & " ,Debito_Credito"
        Ssql = Ssql & vbCrLf & " ,DataBusta"
        Ssql = Ssql & vbCrLf & " ,DataPagamento"
        Ssql = Ssql & vbCrLf & " ,IdSede"
        Ssql = Ssql & vbCrLf & " ,IdValuta"
        Ssql = Ssql & vbCrLf & " ,NumeroTransazione"
        Ssql = Ssql & vbCrLf & " ,InpsDipendente"
        Ssql = Ssql & vbCrLf & " ,InailDipendente"
        Ssql = Ssql & vbCrLf & " ,InpsDatore"
        Ssql = Ssql & vbCrLf & " ,InailDatore"
        Ssql = Ssql & vbCrLf & " ,DetrazioneIrpef"
        Ssql = Ssql & vbCrLf & " ,ConguaglioIrpef"
        Ssql = Ssql & vbCrLf & " ,Debito_CreditoConguaglio"
        Ssql = Ssql & vbCrLf & " ,IrpefLorda"
        Ssql = Ssql & vbCrLf & " ,AltreTrattenute"
        Ssql = Ssql & vbCrLf & " ,Acconti"
        Ssql = Ssql & vbCrLf & " ,IdBusta"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"
        Ssql = Ssql & vbCrLf & " ,IdProgetto"
        Ssql = Ssql & vbCrLf & " ,DataReport"
        Ssql = Ssql & vbCrLf & " ,AccontiPagamenti"
        Ssql = Ssql & vbCrLf & " ,Donazione"
        Ssql = Ssql & vbCrLf & " ,NettoInBusta"
        Ssql = Ssql & vbCrLf & " ,IrpefNetta"
        Ssql = Ssql & vbCrLf & " ,AddRegionale"
        Ssql = Ssql & vbCrLf & " ,AddComunale"
        Ssql = Ssql & vbCrLf & " ,ArrPrecedente"
        Ssql = Ssql & vbCrLf & " ,ArrAttuale"
        Ssql = Ssql & vbCrLf & " ,IdSedeAmm"
        Ssql = Ssql & vbCrLf & " ,Oneri0"
        Ssql = Ssql & vbCrLf & " ,Oneri1"
        Ssql = Ssql & vbCrLf & " ,Oneri2"
        Ssql = Ssql & vbCrLf & " ,Oneri3"
        Ssql = Ssql & vbCrLf & " ,Oneri4"
        Ssql = Ssql & vbCrLf & " ,OneriOng0"
        Ssql = Ssql & vbCrLf & " ,OneriOng1"
        Ssql = Ssql & vbCrLf & " ,OneriOng2"
        Ssql = Ssql & vbCrLf & " ,OneriOng3"
        Ssql = Ssql & vbCrLf & " ,OneriOng4"
        Ssql = Ssql & vbCrLf & " ,ImponibileInps"
        Ssql = Ssql & vbCrLf & " ,ImponibileInail"
        Ssql = Ssql & vbCrLf & " ,AlInps"
        Ssql = Ssql & vbCrLf & " ,AlInail"

        ' Unqualified columns in the WHERE clause refer to this source table, while the correlated
        ' subqueries below name it in full with the database prefix.
        Ssql = Ssql & vbCrLf & " from [" & ApriDbSede.Nome_Db & "].[dbo].[bustetesta]"
        ' Opens two groups: the inner one closes after the office conditions and the outer one
        ' after the partitadoppia EXISTS.
        Ssql = Ssql & vbCrLf & " where (("
        ' ExportField takes precedence over every other flag and matches only the three office
        ' columns; with C_Sede 12 it yields ([IdSedeAmm] = 12) or ([IdSedeLocale] = 12) or
        ' ([IdSede] = 12).
        If StringheSedi.ExportField = True Then

            Ssql = Ssql & vbCrLf & "" & ""
            Ssql = Ssql & vbCrLf & " ([IdSedeAmm] = " & C_Sede
            Ssql = Ssql & vbCrLf & ") or ("
            Ssql = Ssql & vbCrLf & "[IdSedeLocale] = " & C_Sede
            Ssql = Ssql & vbCrLf & ") or ("
            Ssql = Ssql & vbCrLf & "[IdSede] = " & C_Sede
            Ssql = Ssql & vbCrLf & ") "


        Else

            ' ExportBranch is consulted only when ExportField is False.
            If StringheSedi.ExportBranch = True Then
                ' With CondividiSedi also set, the direct office matches are widened by an EXISTS
                ' over areegeografiche.
                If CondividiSedi = True Then

                    Ssql = Ssql & vbCrLf & "([IdSedeAmm] = " & C_Sede
                    Ssql = Ssql & vbCrLf & ") or ("
                    Ssql = Ssql & vbCrLf & "[IdSedeLocale] = " & C_Sede
                    Ssql = Ssql & vbCrLf & ") or ("
                    Ssql = Ssql & vbCrLf & "[IdSede] = " & C_Sede
                    Ssql = Ssql & vbCrLf & ")"

                    ' ApriDbSede.Stringa is overwritten and used as scratch text for the subquery.
                    ' A slip qualifies if any of its three office columns equals the
                    ' IdSedePrincipale or IdSede of an areegeografiche row whose own
                    ' IdSedePrincipale or IdSede is C_Sede. For example, a row with
                    ' IdSedePrincipale 12 and IdSede 30 admits a slip with IdSedeLocale 30 when
                    ' C_Sede is 12.
                    ApriDbSede.Stringa = " OR exists(Select IdSede FROM [" & ApriDbSede.Nome_Db & "].[dbo].[areegeografiche] A"
                    ApriDbSede.Stringa = ApriDbSede.Stringa & vbCrLf & " where  ("
                    ApriDbSede.Stringa = ApriDbSede.Stringa & vbCrLf & " (A.IdSedePrincipale = [" & ApriDbSede.Nome_Db & "].[dbo].[bustetesta].IdSede)"
                    ApriDbSede.Stringa = ApriDbSede.Stringa & vbCrLf & " OR  (A.IdSedePrincipale = [" & ApriDbSede.Nome_Db & "].[dbo].[bustetesta].IdSedeAmm)"
                    ApriDbSede.Stringa = ApriDbSede.Stringa & vbCrLf & " OR  (A.IdSedePrincipale = [" & ApriDbSede.Nome_Db & "].[dbo].[bustetesta].IdSedeLocale)"
                    ApriDbSede.Stringa = ApriDbSede.Stringa & vbCrLf & " OR  (A.IdSede = [" & ApriDbSede.Nome_Db & "].[dbo].[bustetesta].IdSedeLocale)"
                    ApriDbSede.Stringa = ApriDbSede.Stringa & vbCrLf & " OR  (A.IdSede = [" & ApriDbSede.Nome_Db & "].[dbo].[bustetesta].IdSede)"
                    ApriDbSede.Stringa = ApriDbSede.Stringa & vbCrLf & " OR  (A.IdSede = [" & ApriDbSede.Nome_Db & "].[dbo].[bustetesta].IdSedeAmm)"
                    ApriDbSede.Stringa = ApriDbSede.Stringa & vbCrLf & " )"
                    ' The final parenthesis closes the exists( opened above; the where group
                    ' inside it was already closed on the previous line.
                    ApriDbSede.Stringa = ApriDbSede.Stringa & vbCrLf & " and  (a.IdSedePrincipale=" & C_Sede & " OR a.IdSede=" & C_Sede & "))"

                    Ssql = Ssql & vbCrLf & ApriDbSede.Stringa

                Else

                    ' Without CondividiSedi, the branch export matches only the three direct
                    ' office columns.
                    Ssql = Ssql & vbCrLf & "" & ""
                    Ssql = Ssql & vbCrLf & "([IdSedeAmm] = " & C_Sede
                    Ssql = Ssql & vbCrLf & ") or ("
                    Ssql = Ssql & vbCrLf & "[IdSedeLocale] = " & C_Sede
                    Ssql = Ssql & vbCrLf & ") or ("
                    Ssql = Ssql & vbCrLf & "[IdSede] = " & C_Sede
                    Ssql = Ssql & vbCrLf & ")"

                End If

            Else

                ' ExportArea is tested only when neither ExportField nor ExportBranch is set.
                If StringheSedi.ExportArea = True Then

                    ' IdSedeLocale is left out of the direct match in this case only, although the
                    ' area subquery below still compares it.
                    Ssql = Ssql & vbCrLf & "([IdSedeAmm] = " & C_Sede
                    Ssql = Ssql & vbCrLf & ") or ("
                    Ssql = Ssql & vbCrLf & "[IdSede] = " & C_Sede
                    Ssql = Ssql & vbCrLf & ")"

                    ApriDbSede.Stringa = " OR exists(Select IdSede FROM [" & ApriDbSede.Nome_Db & "].[dbo].[areegeografiche] A"
                    ApriDbSede.Stringa = ApriDbSede.Stringa & vbCrLf & " where  ("
                    ApriDbSede.Stringa = ApriDbSede.Stringa & vbCrLf & " (A.IdSedePrincipale = [" & ApriDbSede.Nome_Db & "].[dbo].[bustetesta].IdSede)"
                    ApriDbSede.Stringa = ApriDbSede.Stringa & vbCrLf & " OR  (A.IdSedePrincipale = [" & ApriDbSede.Nome_Db & "].[dbo].[bustetesta].IdSedeAmm)"
                    ApriDbSede.Stringa = ApriDbSede.Stringa & vbCrLf & " OR  (A.IdSedePrincipale = [" & ApriDbSede.Nome_Db & "].[dbo].[bustetesta].IdSedeLocale)"
                    ApriDbSede.Stringa = ApriDbSede.Stringa & vbCrLf & " OR  (A.IdSede = [" & ApriDbSede.Nome_Db & "].[dbo].[bustetesta].IdSedeLocale)"
                    ApriDbSede.Stringa = ApriDbSede.Stringa & vbCrLf & " OR  (A.IdSede = [" & ApriDbSede.Nome_Db & "].[dbo].[bustetesta].IdSede)"
                    ApriDbSede.Stringa = ApriDbSede.Stringa & vbCrLf & " OR  (A.IdSede = [" & ApriDbSede.Nome_Db & "].[dbo].[bustetesta].IdSedeAmm)"
                    ApriDbSede.Stringa = ApriDbSede.Stringa & vbCrLf & " )"
                    ' Area rows are limited by Id_Area instead of C_Sede, so a slip tied to any
                    ' office of that area qualifies, whatever C_Sede is.
                    ApriDbSede.Stringa = ApriDbSede.Stringa & vbCrLf & " and (A.idareageo= " & Id_Area & "))"

                    Ssql = Ssql & vbCrLf & ApriDbSede.Stringa

                Else

                    ' When no export flag is set, CondividiSedi alone chooses between the widened
                    ' filter and the direct filter, producing the same text as the ExportBranch
                    ' case.
                    If CondividiSedi = True Then

                        Ssql = Ssql & vbCrLf & "" & ""
                        Ssql = Ssql & vbCrLf & "([IdSedeAmm] = " & C_Sede
                        Ssql = Ssql & vbCrLf & ") or ("
                        Ssql = Ssql & vbCrLf & "[IdSedeLocale] = " & C_Sede
                        Ssql = Ssql & vbCrLf & ") or ("
                        Ssql = Ssql & vbCrLf & "[IdSede] = " & C_Sede
                        Ssql = Ssql & vbCrLf & ")"

                        ApriDbSede.Stringa = " OR exists(Select IdSede FROM [" & ApriDbSede.Nome_Db & "].[dbo].[areegeografiche] A"
                        ApriDbSede.Stringa = ApriDbSede.Stringa & vbCrLf & " where  ("
                        ApriDbSede.Stringa = ApriDbSede.Stringa & vbCrLf & " (A.IdSedePrincipale = [" & ApriDbSede.Nome_Db & "].[dbo].[bustetesta].IdSede)"
                        ApriDbSede.Stringa = ApriDbSede.Stringa & vbCrLf & " OR  (A.IdSedePrincipale = [" & ApriDbSede.Nome_Db & "].[dbo].[bustetesta].IdSedeAmm)"
                        ApriDbSede.Stringa = ApriDbSede.Stringa & vbCrLf & " OR  (A.IdSedePrincipale = [" & ApriDbSede.Nome_Db & "].[dbo].[bustetesta].IdSedeLocale)"
                        ApriDbSede.Stringa = ApriDbSede.Stringa & vbCrLf & " OR  (A.IdSede = [" & ApriDbSede.Nome_Db & "].[dbo].[bustetesta].IdSedeLocale)"
                        ApriDbSede.Stringa = ApriDbSede.Stringa & vbCrLf & " OR  (A.IdSede = [" & ApriDbSede.Nome_Db & "].[dbo].[bustetesta].IdSede)"
                        ApriDbSede.Stringa = ApriDbSede.Stringa & vbCrLf & " OR  (A.IdSede = [" & ApriDbSede.Nome_Db & "].[dbo].[bustetesta].IdSedeAmm)"
                        ApriDbSede.Stringa = ApriDbSede.Stringa & vbCrLf & " )"
                        ApriDbSede.Stringa = ApriDbSede.Stringa & vbCrLf & " and  (a.IdSedePrincipale=" & C_Sede & " OR a.IdSede=" & C_Sede & "))"

                        Ssql = Ssql & vbCrLf & ApriDbSede.Stringa

                    Else

                        Ssql = Ssql & vbCrLf & "" & ""
                        Ssql = Ssql & vbCrLf & "([IdSedeAmm] = " & C_Sede
                        Ssql = Ssql & vbCrLf & ") or ("
                        Ssql = Ssql & vbCrLf & "[IdSedeLocale] = " & C_Sede
                        Ssql = Ssql & vbCrLf & ") or ("
                        Ssql = Ssql & vbCrLf & "[IdSede] = " & C_Sede
                        Ssql = Ssql & vbCrLf & ")"

                    End If

                    ' Appends only a line break to the statement.
                    Ssql = Ssql & vbCrLf & "" & ""

                End If

            End If

        End If

        ' Closes the inner group opened by "where ((", leaving the outer group open for the EXISTS
        ' below.
        Ssql = Ssql & vbCrLf & ") "
        Ssql = Ssql & vbCrLf & " or "

        ' Also takes any slip whose transaction number has a partitadoppia entry under the slip's
        ' own IdSedeLocale, when that office is C_Sede. The second parenthesis closes the outer group.
        Ssql = Ssql & vbCrLf & "  EXISTS"
        ' Only the existence of a matching row matters here; the selected column itself is never
        ' read.
        Ssql = Ssql & vbCrLf & "   (SELECT     pp.NumeroTransazione"
        Ssql = Ssql & vbCrLf & "       FROM  [" & ApriDbSede.Nome_Db & "].[dbo].[partitadoppia] AS pp "
        Ssql = Ssql & vbCrLf & "       WHERE      "
        Ssql = Ssql & vbCrLf & "       (pp.NumeroTransazione = [" & ApriDbSede.Nome_Db & "].[dbo].[Bustetesta].NumeroTransazione) "
        ' The partitadoppia row must belong to the slip's IdSedeLocale, and that office must be
        ' C_Sede. A slip whose other office columns point to C_Sede, but whose local office
        ' differs, is not reached through this branch.
        Ssql = Ssql & vbCrLf & "       AND (pp.IdSede = [" & ApriDbSede.Nome_Db & "].[dbo].[bustetesta].IdSedelocale) "
        Ssql = Ssql & vbCrLf & "       AND (pp.IdSede = " & C_Sede & ") "
        Ssql = Ssql & vbCrLf & " ))"


        ' F_BilancioNo decides per office whether the date cut-off applies. When it returns True,
        ' only slips dated strictly after F_DataBilancio() are kept. Because the AND follows the
        ' closed outer group, it restricts both the office match and the partitadoppia match.
        If F_BilancioNo(C_Sede) = True Then
            Ssql = Ssql & vbCrLf & " and (DataBusta >  " & StringaData(F_DataBilancio()) & ")"
        End If

        ' Runs the finished statement; the Sub does not check how many rows were copied.
        CreaEseguiSpExport(Ssql)


        Exit Sub
errh:

        ' After the message, Resume Next continues after the failing statement. A failure inside
        ' CreaEseguiSpExport therefore reaches Exit Sub, while a failure during string building
        ' lets the remaining appends and the execute still run.
        MsgBox(Err.Description)
        Resume Next

    End Sub
    ''' <summary>
    ''' Copies payment lines only for slips already present in the target BusteTesta, so
    ''' Export_bustetesta must run first for the same target. Lines belonging to slips that were not
    ''' exported are skipped.
    ''' </summary>
    Public Sub Export_BusteTestaPagamento(ByRef Nome_Database As String, ByRef C_Sede As Double)

        On Error GoTo errh

        Err.Clear()


        Ssql = ""
        ' The target table and the source table share this name and column set, so both column
        ' lists below must change together.
        Ssql = Ssql & vbCrLf & "INSERT INTO [" & Nome_Database & "].[dbo].[BusteTestaPagamento] ("
        Ssql = Ssql & vbCrLf & "IdBusta"
        Ssql = Ssql & vbCrLf & " ,IDConto"
        Ssql = Ssql & vbCrLf & " ,IDgruppo"
        Ssql = Ssql & vbCrLf & " ,ImportoPrelievi"
        Ssql = Ssql & vbCrLf & " ,EuroPrelievi"
        Ssql = Ssql & vbCrLf & " ,Description"
        Ssql = Ssql & vbCrLf & " ,Ref_Nr"
        Ssql = Ssql & vbCrLf & " ,DataReport"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"
        Ssql = Ssql & vbCrLf & " ,numerotransazione"
        Ssql = Ssql & vbCrLf & " ,idValuta"
        Ssql = Ssql & vbCrLf & " ,idprogettorendiconto"
        Ssql = Ssql & vbCrLf & " ,Datapagamento"
        Ssql = Ssql & vbCrLf & " ,idsede"
        Ssql = Ssql & vbCrLf & " ,IdSedeAmm"
        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & "IdBusta"
        Ssql = Ssql & vbCrLf & " ,IDConto"
        Ssql = Ssql & vbCrLf & " ,IDgruppo"
        Ssql = Ssql & vbCrLf & " ,ImportoPrelievi"
        Ssql = Ssql & vbCrLf & " ,EuroPrelievi"
        Ssql = Ssql & vbCrLf & " ,Description"
        Ssql = Ssql & vbCrLf & " ,Ref_Nr"
        Ssql = Ssql & vbCrLf & " ,DataReport"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"
        Ssql = Ssql & vbCrLf & " ,numerotransazione"
        Ssql = Ssql & vbCrLf & " ,idValuta"
        Ssql = Ssql & vbCrLf & " ,idprogettorendiconto"
        Ssql = Ssql & vbCrLf & " ,Datapagamento"
        Ssql = Ssql & vbCrLf & " ,idsede"
        Ssql = Ssql & vbCrLf & " ,IdSedeAmm"

        Ssql = Ssql & vbCrLf & " from [" & ApriDbSede.Nome_Db & "].[dbo].[BusteTestaPagamento]"
        Ssql = Ssql & vbCrLf & " where "
        ' Inside the subquery, the bare idBusta resolves to the target BusteTesta, and the fully
        ' named source table ties each candidate payment line to that slip. The match relies on
        ' IdBusta being the same in both databases, and Export_bustetesta copies IdBusta as a
        ' plain value.
        Ssql = Ssql & vbCrLf & " Exists ( select IdBusta  "
        Ssql = Ssql & vbCrLf & " from [" & Nome_Database & "].[dbo].[BusteTesta]"
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " idBusta = [" & ApriDbSede.Nome_Db & "].[dbo].[BusteTestaPagamento].idbusta"
        Ssql = Ssql & vbCrLf & ")"

        CreaEseguiSpExport(Ssql)


        Exit Sub
errh:

        MsgBox(Err.Description)
        Resume Next

    End Sub
    ''' <summary>
    ''' Copies rate rows only for projects already present in the target Progetti, then copies the
    ''' whole CambiWhat table without any filter.
    ''' </summary>
    Public Sub Export_cambi(ByRef Nome_Database As String, ByRef C_Sede As Double)

        On Error GoTo errh

        Err.Clear()


        Ssql = ""
        Ssql = Ssql & vbCrLf & "INSERT INTO [" & Nome_Database & "].[dbo].[cambi] ("
        Ssql = Ssql & vbCrLf & "IdValuta"
        Ssql = Ssql & vbCrLf & " ,Inizio"
        Ssql = Ssql & vbCrLf & " ,Fine"
        Ssql = Ssql & vbCrLf & " ,Tasso"
        Ssql = Ssql & vbCrLf & " ,IdProgetto"
        Ssql = Ssql & vbCrLf & " ,IdSede"
        Ssql = Ssql & vbCrLf & " ,TassoCalcolato"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"
        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & "IdValuta"
        Ssql = Ssql & vbCrLf & " ,Inizio"
        Ssql = Ssql & vbCrLf & " ,Fine"
        Ssql = Ssql & vbCrLf & " ,Tasso"
        Ssql = Ssql & vbCrLf & " ,IdProgetto"
        Ssql = Ssql & vbCrLf & " ,IdSede"
        Ssql = Ssql & vbCrLf & " ,TassoCalcolato"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"

        Ssql = Ssql & vbCrLf & " from [" & ApriDbSede.Nome_Db & "].[dbo].[cambi]"
        Ssql = Ssql & vbCrLf & " where "
        ' A cambi row whose idProgetto is null, or has no matching project in the target, is not
        ' copied.
        Ssql = Ssql & vbCrLf & " Exists ( select id  "
        Ssql = Ssql & vbCrLf & " from [" & Nome_Database & "].[dbo].[Progetti]"
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " id = [" & ApriDbSede.Nome_Db & "].[dbo].[cambi].idProgetto"
        Ssql = Ssql & vbCrLf & ")"

        CreaEseguiSpExport(Ssql)


        ' Ssql is reset and reused for a second, independent statement; because of Resume Next,
        ' this statement still runs even if the first insert failed.
        Ssql = ""
        Ssql = Ssql & vbCrLf & "INSERT INTO [" & Nome_Database & "].[dbo].[CambiWhat] ("
        Ssql = Ssql & vbCrLf & " IdEuro, id, IT, EN, ES, PO, FR"
        Ssql = Ssql & vbCrLf & " ) "
        ' No check is made for rows already present in the target CambiWhat; every source row is
        ' selected.
        Ssql = Ssql & vbCrLf & " Select IdEuro, ID, IT, EN, ES, PO, FR"
        Ssql = Ssql & vbCrLf & " from [" & ApriDbSede.Nome_Db & "].[dbo].[CambiWhat]"


        CreaEseguiSpExport(Ssql)

        Exit Sub
errh:

        MsgBox(Err.Description)
        Resume Next

    End Sub
    ''' <summary>
    ''' Applies the same project-based filter as the cambi export, this time to CambiDiretti.
    ''' </summary>
    Public Sub Export_CambiDiretti(ByRef Nome_Database As String, ByRef C_Sede As Double)

        On Error GoTo errh

        Err.Clear()


        Ssql = ""
        Ssql = Ssql & vbCrLf & "INSERT INTO [" & Nome_Database & "].[dbo].[CambiDiretti] ("
        Ssql = Ssql & vbCrLf & "IdValuta"
        Ssql = Ssql & vbCrLf & " ,Inizio"
        Ssql = Ssql & vbCrLf & " ,Fine"
        Ssql = Ssql & vbCrLf & " ,Tasso"
        Ssql = Ssql & vbCrLf & " ,IdProgetto"
        Ssql = Ssql & vbCrLf & " ,IdSede"
        Ssql = Ssql & vbCrLf & " ,TassoCalcolato"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"
        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " Select "
        Ssql = Ssql & vbCrLf & "IdValuta"
        Ssql = Ssql & vbCrLf & " ,Inizio"
        Ssql = Ssql & vbCrLf & " ,Fine"
        Ssql = Ssql & vbCrLf & " ,Tasso"
        Ssql = Ssql & vbCrLf & " ,IdProgetto"
        Ssql = Ssql & vbCrLf & " ,IdSede"
        Ssql = Ssql & vbCrLf & " ,TassoCalcolato"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"

        Ssql = Ssql & vbCrLf & " from [" & ApriDbSede.Nome_Db & "].[dbo].[CambiDiretti]"
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " Exists ( Select id  "
        Ssql = Ssql & vbCrLf & " from [" & Nome_Database & "].[dbo].[Progetti]"
        Ssql = Ssql & vbCrLf & " where "
        ' The correlated reference must name the source table exactly as written in the FROM
        ' clause above, database prefix included.
        Ssql = Ssql & vbCrLf & " id = [" & ApriDbSede.Nome_Db & "].[dbo].[cambiDiretti].idProgetto"
        Ssql = Ssql & vbCrLf & ")"

        CreaEseguiSpExport(Ssql)

        Exit Sub
errh:

        MsgBox(Err.Description)
        Resume Next

    End Sub
    ''' <summary>
    ''' Fixed rates are copied when IdProgetto is 0 or when they belong to a project that exists in
    ''' the target.
    ''' </summary>
    Public Sub Export_CambiFissi(ByRef Nome_Database As String, ByRef C_Sede As Double)

        On Error GoTo errh
        ' Runs on the connection cn, against whichever database cn points to, before the copy
        ' starts, removing fixed-rate rows whose IdValutaReport is 0. Because it comes before
        ' Err.Clear, a failure here shows a message and the copy still proceeds.
        cn.Execute("Delete from cambifissi where IdValutaReport =0")

        Err.Clear()


        Ssql = ""
        Ssql = Ssql & vbCrLf & "INSERT INTO [" & Nome_Database & "].[dbo].[CambiFissi] ("
        Ssql = Ssql & vbCrLf & "IdValuta"
        Ssql = Ssql & vbCrLf & " ,Inizio"
        Ssql = Ssql & vbCrLf & " ,Fine"
        Ssql = Ssql & vbCrLf & " ,Tasso"
        Ssql = Ssql & vbCrLf & " ,IdProgetto"
        Ssql = Ssql & vbCrLf & " ,IdSede"
        Ssql = Ssql & vbCrLf & " ,TassoCalcolato"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"
        ' IdValutaReport and Dividi exist only in this rate table, so its column lists differ from
        ' those of cambi and CambiDiretti.
        Ssql = Ssql & vbCrLf & " ,IdValutaReport"
        Ssql = Ssql & vbCrLf & " ,Dividi"
        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " Select "
        Ssql = Ssql & vbCrLf & "IdValuta"
        Ssql = Ssql & vbCrLf & " ,Inizio"
        Ssql = Ssql & vbCrLf & " ,Fine"
        Ssql = Ssql & vbCrLf & " ,Tasso"
        Ssql = Ssql & vbCrLf & " ,IdProgetto"
        Ssql = Ssql & vbCrLf & " ,IdSede"
        Ssql = Ssql & vbCrLf & " ,TassoCalcolato"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"
        Ssql = Ssql & vbCrLf & " ,IdValutaReport"
        Ssql = Ssql & vbCrLf & " ,Dividi"

        Ssql = Ssql & vbCrLf & " from [" & ApriDbSede.Nome_Db & "].[dbo].[CambiFissi]"
        ' IdProgetto=0 and the EXISTS are joined by OR, so a row with IdProgetto 0 is copied even
        ' though no project with id 0 needs to exist in the target.
        Ssql = Ssql & vbCrLf & " where IdProgetto=0"
        Ssql = Ssql & vbCrLf & " Or Exists ( Select id  "
        Ssql = Ssql & vbCrLf & " from [" & Nome_Database & "].[dbo].[Progetti]"
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " id = [" & ApriDbSede.Nome_Db & "].[dbo].[cambiFissi].idProgetto"
        Ssql = Ssql & vbCrLf & ")"

        ' Because of the OR above, rows with a project id are still limited to projects already
        ' exported into the target Progetti.
        CreaEseguiSpExport(Ssql)


        Exit Sub
errh:

        MsgBox(Err.Description)
        Resume Next

    End Sub
End Module
