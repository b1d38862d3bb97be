' Copies table rows from the source database named by the module-level Nome_Db into the same-named
' tables of the target database passed as Nome_Database. Each Export_ routine builds one INSERT
' ... SELECT statement in the shared Ssql variable and passes it to CreaEseguiSpExport. Some
' routines place the text returned by F_Accendi and F_Spegni around the INSERT, and
' Export_Acquisti narrows its rows by C_Sede and several module-level flags.
' Export_AcquistiPagamenti and Export_AreaBilOng keep only rows whose parent already exists in the
' target, so Acquisti and Conti must be filled there before those routines run.
Partial Module ExpTabelle1_14

    ''' <summary>
    ''' Copies every row of tipocontributo with no filter. Nome_Database names only the target; the
    ''' FROM side always uses Nome_Db.
    ''' </summary>
    Public Sub Export_tipocontributo(ByRef Nome_Database As String)


        ' Any runtime error jumps to Errore, which shows the message and then resumes at the
        ' statement after the one that failed. An error inside CreaEseguiSpExport therefore falls
        ' through to Exit Sub and is never raised to the caller.
        On Error GoTo Errore

        ' Clears any error left by earlier code, so the handler reports only a failure from this
        ' routine.
        Err.Clear()

        ' The INSERT and SELECT column lists are matched by position, not by name. A column added
        ' to one list must be added at the same place in the other.
        Ssql = vbCrLf & "INSERT INTO [" & Nome_Database & "].[dbo].[tipocontributo] ("
        Ssql = Ssql & vbCrLf & "IdTipoContributo"
        Ssql = Ssql & vbCrLf & " ,TipoContributo"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"
        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & "IdTipoContributo"
        Ssql = Ssql & vbCrLf & " ,TipoContributo"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"


        ' Both database names go into the text as they are, inside square brackets, so a name
        ' containing a closing bracket would break the statement.
        Ssql = Ssql & vbCrLf & " from [" & Nome_Db & "].[dbo].[tipocontributo]"

        Call CreaEseguiSpExport(Ssql)


        ' Stops normal flow from falling into the Errore label below.
        Exit Sub



Errore:
        MsgBox(Err.Description)

        Resume Next
    End Sub

    ''' <summary>
    ''' Copies all of ValutaMain with no filter and without the F_Accendi/F_Spegni wrapping that the
    ''' valute routines use.
    ''' </summary>
    Public Sub Export_ValutaMain(ByRef Nome_Database As String)


        On Error GoTo Errore

        Err.Clear()

        Ssql = vbCrLf & "INSERT INTO [" & Nome_Database & "].[dbo].[ValutaMain] ("
        Ssql = Ssql & vbCrLf & "Id"
        Ssql = Ssql & vbCrLf & " ,IdValutaMain"
        Ssql = Ssql & vbCrLf & " ,IE"
        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & "Id"
        Ssql = Ssql & vbCrLf & " ,IdValutaMain"
        Ssql = Ssql & vbCrLf & " ,IE"


        Ssql = Ssql & vbCrLf & " from [" & Nome_Db & "].[dbo].[ValutaMain]"

        Call CreaEseguiSpExport(Ssql)


        Exit Sub



Errore:
        MsgBox(Err.Description)

        Resume Next
    End Sub

    Public Sub Export_valute(ByRef Nome_Database As String)


        On Error GoTo Errore

        Err.Clear()

        ' F_Accendi's text for the target table comes before the INSERT and F_Spegni's text comes
        ' after it. All three parts go to the server as one batch in a single CreaEseguiSpExport
        ' call.
        Ssql = vbCrLf & F_Accendi(Nome_Database, "valute")
        Ssql = Ssql & vbCrLf & "INSERT INTO [" & Nome_Database & "].[dbo].[valute] ("
        Ssql = Ssql & vbCrLf & "Id"
        Ssql = Ssql & vbCrLf & " ,Descrizione"
        Ssql = Ssql & vbCrLf & " ,IdSede"
        Ssql = Ssql & vbCrLf & " ,IdAutoNumber"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"
        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & "Id"
        Ssql = Ssql & vbCrLf & " ,Descrizione"
        Ssql = Ssql & vbCrLf & " ,IdSede"
        Ssql = Ssql & vbCrLf & " ,IdAutoNumber"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"


        Ssql = Ssql & vbCrLf & " from [" & Nome_Db & "].[dbo].[valute]"
        ' The trailing line break ends the batch after the F_Spegni text.
        Ssql = Ssql & vbCrLf & F_Spegni(Nome_Database, "valute") & vbCrLf

        Call CreaEseguiSpExport(Ssql)


        Exit Sub



Errore:
        MsgBox(Err.Description)
        ' On any error, Spegni is called directly with the same database and table that F_Spegni
        ' received, so the step paired with F_Accendi is repeated outside the batch before
        ' execution resumes.
        Spegni(Nome_Database, "valute")
        Resume Next
    End Sub

    ''' <summary>
    ''' Same pattern as Export_valute, with the extra IdOld column; the table name passed to
    ''' F_Accendi, F_Spegni and Spegni must match the INSERT target.
    ''' </summary>
    Public Sub Export_valuteLoco(ByRef Nome_Database As String)


        On Error GoTo Errore

        Err.Clear()

        Ssql = vbCrLf & F_Accendi(Nome_Database, "valuteLoco")
        Ssql = Ssql & vbCrLf & "INSERT INTO [" & Nome_Database & "].[dbo].[valuteLoco] ("
        Ssql = Ssql & vbCrLf & "Id"
        Ssql = Ssql & vbCrLf & " ,IdOld"
        Ssql = Ssql & vbCrLf & " ,Descrizione"
        Ssql = Ssql & vbCrLf & " ,IdSede"
        Ssql = Ssql & vbCrLf & " ,IdAutoNumber"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"
        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & "Id"
        Ssql = Ssql & vbCrLf & " ,IdOld"
        Ssql = Ssql & vbCrLf & " ,Descrizione"
        Ssql = Ssql & vbCrLf & " ,IdSede"
        Ssql = Ssql & vbCrLf & " ,IdAutoNumber"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"


        Ssql = Ssql & vbCrLf & " from [" & Nome_Db & "].[dbo].[valuteLoco]"
        Ssql = Ssql & vbCrLf & F_Spegni(Nome_Database, "valuteLoco") & vbCrLf

        Call CreaEseguiSpExport(Ssql)


        Exit Sub



Errore:
        MsgBox(Err.Description)
        ' Repeats the closing step for valuteLoco when anything in this routine fails.
        Spegni(Nome_Database, "valuteLoco")
        Resume Next
    End Sub

    ''' <summary>
    ''' Copies ZoneGeografiche with only its idAutonumber and Descrizione columns, wrapped like the
    ''' other tables that use F_Accendi.
    ''' </summary>
    Public Sub Export_ZoneGeografiche(ByRef Nome_Database As String)


        On Error GoTo Errore

        Err.Clear()

        Ssql = vbCrLf & F_Accendi(Nome_Database, "ZoneGeografiche")
        Ssql = Ssql & vbCrLf & "INSERT INTO [" & Nome_Database & "].[dbo].[ZoneGeografiche] ("
        Ssql = Ssql & vbCrLf & "idAutonumber"
        Ssql = Ssql & vbCrLf & " ,Descrizione"
        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & "idAutonumber"
        Ssql = Ssql & vbCrLf & " ,Descrizione"


        Ssql = Ssql & vbCrLf & " from [" & Nome_Db & "].[dbo].[ZoneGeografiche]"
        Ssql = Ssql & vbCrLf & F_Spegni(Nome_Database, "ZoneGeografiche") & vbCrLf

        Call CreaEseguiSpExport(Ssql)


        Exit Sub



Errore:
        MsgBox(Err.Description)
        Spegni(Nome_Database, "ZoneGeografiche")
        Resume Next
    End Sub

    ''' <summary>
    ''' Copies only the purchases linked to C_Sede. The WHERE clause opens with an idsede test and
    ''' then adds one OR branch. The first true flag, in the order ExportField, ExportBranch,
    ''' ExportCountry, ExportArea, chooses that branch; the last Else runs when none is set.
    ''' </summary>
    Public Sub Export_Acquisti(ByRef Nome_Database As String, ByRef C_Sede As Double)


        On Error GoTo Errore

        Err.Clear()

        ' Ssql is reset here because every later part is appended to it.
        Ssql = ""
        Ssql = Ssql & vbCrLf & "INSERT INTO [" & Nome_Database & "].[dbo].[Acquisti] ("
        Ssql = Ssql & vbCrLf & "IdAcquisto"
        Ssql = Ssql & vbCrLf & " ,IDContatto"
        Ssql = Ssql & vbCrLf & " ,IDConto"
        Ssql = Ssql & vbCrLf & " ,DataTransazione"
        Ssql = Ssql & vbCrLf & " ,DataReport"
        Ssql = Ssql & vbCrLf & " ,NumeroTransazione"
        Ssql = Ssql & vbCrLf & " ,IdSede"
        Ssql = Ssql & vbCrLf & " ,IdValuta"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"
        Ssql = Ssql & vbCrLf & " ,IdProgetto"
        Ssql = Ssql & vbCrLf & " ,ImportoAcquisto"
        Ssql = Ssql & vbCrLf & " ,Arrotondamento"
        Ssql = Ssql & vbCrLf & " ,Description"
        Ssql = Ssql & vbCrLf & " ,Ref_Nr"
        Ssql = Ssql & vbCrLf & " ,IdSedeAmm"
        Ssql = Ssql & vbCrLf & " ,IdProgettoAdmin"
        Ssql = Ssql & vbCrLf & " ,Vat"
        Ssql = Ssql & vbCrLf & " ,IdContoIva"
        Ssql = Ssql & vbCrLf & " ,Iva"
        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & "IdAcquisto"
        Ssql = Ssql & vbCrLf & " ,IDContatto"
        Ssql = Ssql & vbCrLf & " ,IDConto"
        Ssql = Ssql & vbCrLf & " ,DataTransazione"
        Ssql = Ssql & vbCrLf & " ,DataReport"
        Ssql = Ssql & vbCrLf & " ,NumeroTransazione"
        Ssql = Ssql & vbCrLf & " ,IdSede"
        Ssql = Ssql & vbCrLf & " ,IdValuta"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"
        Ssql = Ssql & vbCrLf & " ,IdProgetto"
        Ssql = Ssql & vbCrLf & " ,ImportoAcquisto"
        Ssql = Ssql & vbCrLf & " ,Arrotondamento"
        Ssql = Ssql & vbCrLf & " ,Description"
        Ssql = Ssql & vbCrLf & " ,Ref_Nr"
        Ssql = Ssql & vbCrLf & " ,IdSedeAmm"
        Ssql = Ssql & vbCrLf & " ,IdProgettoAdmin"
        Ssql = Ssql & vbCrLf & " ,Vat"
        Ssql = Ssql & vbCrLf & " ,IdContoIva"
        Ssql = Ssql & vbCrLf & " ,Iva"


        Ssql = Ssql & vbCrLf & " from [" & Nome_Db & "].[dbo].[Acquisti]"
        Ssql = Ssql & vbCrLf & " where "
        ' C_Sede is a Double joined straight into the SQL text. For example, 12 produces " ( idsede
        ' = 12".
        Ssql = Ssql & vbCrLf & " ( idsede = " & C_Sede
        ' ExportField adds the administrative site. With C_Sede 12 the filter becomes "( idsede =
        ' 12 OR idsedeamm = 12 )".
        If ExportField = True Then
            Ssql = Ssql & vbCrLf & ""
            Ssql = Ssql & vbCrLf & "  OR idsedeamm = " & C_Sede
        Else
            ' With C_Sede 12 this branch yields "( idsede = 12 OR ([IdSedeAmm] = 12) or ([IdSede]
            ' = 12) )", and it may add an EXISTS test after that.
            If ExportBranch = True Then
                Ssql = Ssql & vbCrLf & ""
                Ssql = Ssql & vbCrLf & " OR ([IdSedeAmm] = " & C_Sede
                Ssql = Ssql & vbCrLf & ") or ("
                Ssql = Ssql & vbCrLf & "[IdSede] = " & C_Sede
                Ssql = Ssql & vbCrLf & ")"

                ' A row also qualifies when any of its IdSede, IdSedeAmm or idsedelocale equals an
                ' areegeografiche row's IdSedePrincipale or IdSede, and that area row has
                ' IdSedePrincipale or IdSede equal to C_Sede. For example, with C_Sede 12, a
                ' purchase with IdSede 30 is copied if some area row pairs 30 with 12.
                If CondividiSedi = True Then
                    Stringa = " OR exists(Select IdSede FROM [" & Nome_Db & "].[dbo].[areegeografiche] A"
                    Stringa = Stringa & vbCrLf & " where  ("
                    ' The outer row is named with its full three-part name because the subquery's
                    ' alias A has columns with the same names, and those would otherwise take
                    ' their place.
                    Stringa = Stringa & vbCrLf & " (A.IdSedePrincipale = [" & Nome_Db & "].[dbo].[Acquisti].IdSede)"
                    Stringa = Stringa & vbCrLf & " OR  (A.IdSedePrincipale = [" & Nome_Db & "].[dbo].[Acquisti].IdSedeAmm)"

                    Stringa = Stringa & vbCrLf & " OR  (A.IdSedePrincipale = [" & Nome_Db & "].[dbo].[Acquisti].idsedelocale)"

                    Stringa = Stringa & vbCrLf & " OR  (A.IdSede = [" & Nome_Db & "].[dbo].[Acquisti].IdSede)"
                    Stringa = Stringa & vbCrLf & " OR  (A.IdSede = [" & Nome_Db & "].[dbo].[Acquisti].idsedelocale)"
                    Stringa = Stringa & vbCrLf & " OR  (A.IdSede = [" & Nome_Db & "].[dbo].[Acquisti].IdSedeAmm)"
                    Stringa = Stringa & vbCrLf & " )"

                    ' The final extra parenthesis closes the exists( call opened at the start of
                    ' Stringa.
                    Stringa = Stringa & vbCrLf & " and  (a.IdSedePrincipale=" & C_Sede & " OR a.IdSede=" & C_Sede & "))"

                    Ssql = Ssql & vbCrLf & Stringa
                End If

            Else
                ' Keeps purchases whose idsede belongs to an elencosedi row with IdStato equal to
                ' the module-level Id_Stato. The only C_Sede test left is the opening idsede one.
                If ExportCountry = True Then
                    Stringa = " OR exists(Select IdSede FROM [" & Nome_Db & "].[dbo].[elencosedi] A"
                    Stringa = Stringa & vbCrLf & " where  "
                    Stringa = Stringa & vbCrLf & " (A.IdStato = " & Id_Stato & ") AND ([" & Nome_Db & "].[dbo].[Acquisti].idsede = A.idsede))"

                    Ssql = Ssql & vbCrLf & Stringa
                Else
                    ' Links through areegeografiche by the module-level Id_Area on IdAreaGeo, and
                    ' checks only IdSede and IdSedeAmm, not idsedelocale.
                    If ExportArea = True Then
                        Ssql = Ssql & vbCrLf & ""
                        Stringa = " OR exists(Select IdSede FROM [" & Nome_Db & "].[dbo].[areegeografiche] A"
                        Stringa = Stringa & vbCrLf & " where  ("
                        Stringa = Stringa & vbCrLf & " (A.IdSedePrincipale = [" & Nome_Db & "].[dbo].[Acquisti].IdSede)"
                        Stringa = Stringa & vbCrLf & " OR  (A.IdSedePrincipale = [" & Nome_Db & "].[dbo].[Acquisti].IdSedeAmm)"
                        Stringa = Stringa & vbCrLf & " OR  (A.IdSede = [" & Nome_Db & "].[dbo].[Acquisti].IdSede)"
                        Stringa = Stringa & vbCrLf & " OR  (A.IdSede = [" & Nome_Db & "].[dbo].[Acquisti].IdSedeAmm)"
                        Stringa = Stringa & vbCrLf & " )"
                        Stringa = Stringa & vbCrLf & " and  (a.IdAreaGeo=" & Id_Area & "))"
                        Ssql = Ssql & vbCrLf & Stringa
                    Else
                        ' When no flag is set, the filter matches the ExportBranch one.
                        Ssql = Ssql & vbCrLf & ""
                        Ssql = Ssql & vbCrLf & " OR ([IdSedeAmm] = " & C_Sede
                        Ssql = Ssql & vbCrLf & ") or ("
                        Ssql = Ssql & vbCrLf & "[IdSede] = " & C_Sede
                        Ssql = Ssql & vbCrLf & ")"

                        ' Unlike the ExportBranch version, this EXISTS test leaves out the
                        ' idsedelocale comparisons.
                        If CondividiSedi = True Then
                            Stringa = " OR exists(Select IdSede FROM [" & Nome_Db & "].[dbo].[areegeografiche] A"
                            Stringa = Stringa & vbCrLf & " where  ("
                            Stringa = Stringa & vbCrLf & " (A.IdSedePrincipale = [" & Nome_Db & "].[dbo].[Acquisti].IdSede)"
                            Stringa = Stringa & vbCrLf & " OR  (A.IdSedePrincipale = [" & Nome_Db & "].[dbo].[Acquisti].IdSedeAmm)"

                            Stringa = Stringa & vbCrLf & " OR  (A.IdSede = [" & Nome_Db & "].[dbo].[Acquisti].IdSede)"
                            Stringa = Stringa & vbCrLf & " OR  (A.IdSede = [" & Nome_Db & "].[dbo].[Acquisti].IdSedeAmm)"
                            Stringa = Stringa & vbCrLf & " )"

                            Stringa = Stringa & vbCrLf & " and  (a.IdSedePrincipale=" & C_Sede & " OR a.IdSede=" & C_Sede & "))"

                            Ssql = Ssql & vbCrLf & Stringa
                        End If
                    End If
                End If

            End If
        End If
        ' Closes the group opened by "( idsede =", so every OR alternative above becomes a single
        ' condition and the date test below applies to all of them. Example: "( idsede = 12 OR
        ' idsedeamm = 12 ) and (datatransazione > ...)".
        Ssql = Ssql & vbCrLf & " )"
        ' When F_BilancioNo is true for this site, only transactions strictly after F_DataBilancio
        ' are copied, with the date formatted by StringaData. A transaction dated exactly on that
        ' date is left out.
        If F_BilancioNo(C_Sede) = True Then
            Ssql = Ssql & vbCrLf & " and (datatransazione >  " & StringaData(F_DataBilancio()) & ")"
        End If

        Call CreaEseguiSpExport(Ssql)


        Exit Sub



Errore:
        MsgBox(Err.Description)

        Resume Next
    End Sub

    ''' <summary>
    ''' Takes no site filter of its own: a payment is copied only when its idacquisto already exists
    ''' in the target Acquisti. It must therefore run after Export_Acquisti, and the site choice
    ''' made there carries over to payments.
    ''' </summary>
    Public Sub Export_AcquistiPagamenti(ByRef Nome_Database As String, ByRef C_Sede As Double)


        On Error GoTo Errore

        Err.Clear()

        Ssql = ""
        Ssql = Ssql & vbCrLf & "INSERT INTO [" & Nome_Database & "].[dbo].[AcquistiPagamenti] ("
        Ssql = Ssql & vbCrLf & "IdAcquisto"
        Ssql = Ssql & vbCrLf & " ,IDConto"
        Ssql = Ssql & vbCrLf & " ,idValuta"
        Ssql = Ssql & vbCrLf & " ,ImportoPrelievi"
        Ssql = Ssql & vbCrLf & " ,EuroPrelievi"
        Ssql = Ssql & vbCrLf & " ,Description"
        Ssql = Ssql & vbCrLf & " ,Ref_Nr"
        Ssql = Ssql & vbCrLf & " ,Datapagamento"
        Ssql = Ssql & vbCrLf & " ,DataReport"
        Ssql = Ssql & vbCrLf & " ,numerotransazione"
        Ssql = Ssql & vbCrLf & " ,idsede"
        Ssql = Ssql & vbCrLf & " ,idprogettorendiconto"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"
        Ssql = Ssql & vbCrLf & " ,IdSedeAmm"
        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & "IdAcquisto"
        Ssql = Ssql & vbCrLf & " ,IDConto"
        Ssql = Ssql & vbCrLf & " ,idValuta"
        Ssql = Ssql & vbCrLf & " ,ImportoPrelievi"
        Ssql = Ssql & vbCrLf & " ,EuroPrelievi"
        Ssql = Ssql & vbCrLf & " ,Description"
        Ssql = Ssql & vbCrLf & " ,Ref_Nr"
        Ssql = Ssql & vbCrLf & " ,Datapagamento"
        Ssql = Ssql & vbCrLf & " ,DataReport"
        Ssql = Ssql & vbCrLf & " ,numerotransazione"
        Ssql = Ssql & vbCrLf & " ,idsede"
        Ssql = Ssql & vbCrLf & " ,idprogettorendiconto"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"
        Ssql = Ssql & vbCrLf & " ,IdSedeAmm"


        Ssql = Ssql & vbCrLf & " from [" & Nome_Db & "].[dbo].[AcquistiPagamenti]"
        Ssql = Ssql & vbCrLf & " where "
        ' The subquery reads the target database's Acquisti, while the correlated column points
        ' back to the source row through Nome_Db.
        Ssql = Ssql & vbCrLf & " Exists ( select idacquisto  "
        Ssql = Ssql & vbCrLf & " from [" & Nome_Database & "].[dbo].[Acquisti]"
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " idacquisto = [" & Nome_Db & "].[dbo].[AcquistiPagamenti].idacquisto"
        Ssql = Ssql & vbCrLf & ")"

        Call CreaEseguiSpExport(Ssql)


        Exit Sub



Errore:
        MsgBox(Err.Description)

        Resume Next
    End Sub

    ''' <summary>
    ''' Copies every AltriDebiti row, with no WHERE clause on site or date.
    ''' </summary>
    Public Sub Export_AltriDebiti(ByRef Nome_Database As String, ByRef C_Sede As Double)


        On Error GoTo Errore

        Err.Clear()

        Ssql = ""
        Ssql = Ssql & vbCrLf & "INSERT INTO [" & Nome_Database & "].[dbo].[AltriDebiti] ("
        Ssql = Ssql & vbCrLf & "IDconto"
        Ssql = Ssql & vbCrLf & " ,DataEmissione"
        Ssql = Ssql & vbCrLf & " ,ImportoDebito"
        Ssql = Ssql & vbCrLf & " ,Descrizione"
        Ssql = Ssql & vbCrLf & " ,IdPagamento"
        Ssql = Ssql & vbCrLf & " ,IDBanca"
        Ssql = Ssql & vbCrLf & " ,idProgettoRendiconto"
        Ssql = Ssql & vbCrLf & " ,idTransazione"
        Ssql = Ssql & vbCrLf & " ,idsede"
        Ssql = Ssql & vbCrLf & " ,DataRegistrazione"
        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & "IDconto"
        Ssql = Ssql & vbCrLf & " ,DataEmissione"
        Ssql = Ssql & vbCrLf & " ,ImportoDebito"
        Ssql = Ssql & vbCrLf & " ,Descrizione"
        Ssql = Ssql & vbCrLf & " ,IdPagamento"
        Ssql = Ssql & vbCrLf & " ,IDBanca"
        Ssql = Ssql & vbCrLf & " ,idProgettoRendiconto"
        Ssql = Ssql & vbCrLf & " ,idTransazione"
        Ssql = Ssql & vbCrLf & " ,idsede"
        Ssql = Ssql & vbCrLf & " ,DataRegistrazione"
        Ssql = Ssql & vbCrLf & " from [" & Nome_Db & "].[dbo].[AltriDebiti]"

        Call CreaEseguiSpExport(Ssql)


        Exit Sub



Errore:
        MsgBox(Err.Description)

        Resume Next
    End Sub

    ''' <summary>
    ''' Copies every AltriDebitiPagamenti row unfiltered, so it does not depend on which AltriDebiti
    ''' rows are in the target.
    ''' </summary>
    Public Sub Export_AltriDebitiPagamenti(ByRef Nome_Database As String, ByRef C_Sede As Double)


        On Error GoTo Errore

        Err.Clear()

        Ssql = ""
        Ssql = Ssql & vbCrLf & "INSERT INTO [" & Nome_Database & "].[dbo].[AltriDebitiPagamenti] ("
        Ssql = Ssql & vbCrLf & "IdDebito"
        Ssql = Ssql & vbCrLf & " ,Idconto"
        Ssql = Ssql & vbCrLf & " ,NRrate"
        Ssql = Ssql & vbCrLf & " ,RataNr"
        Ssql = Ssql & vbCrLf & " ,IdData"
        Ssql = Ssql & vbCrLf & " ,DataPagamento"
        Ssql = Ssql & vbCrLf & " ,ImportoPagamento"
        Ssql = Ssql & vbCrLf & " ,Note"
        Ssql = Ssql & vbCrLf & " ,IDPagamento"
        Ssql = Ssql & vbCrLf & " ,IDBanca"
        Ssql = Ssql & vbCrLf & " ,Pagato"
        Ssql = Ssql & vbCrLf & " ,DataPagato"
        Ssql = Ssql & vbCrLf & " ,ImportoPagato"
        Ssql = Ssql & vbCrLf & " ,idprogettoRendiconto"
        Ssql = Ssql & vbCrLf & " ,idTransazione"
        Ssql = Ssql & vbCrLf & " ,idsede"
        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & "IdDebito"
        Ssql = Ssql & vbCrLf & " ,Idconto"
        Ssql = Ssql & vbCrLf & " ,NRrate"
        Ssql = Ssql & vbCrLf & " ,RataNr"
        Ssql = Ssql & vbCrLf & " ,IdData"
        Ssql = Ssql & vbCrLf & " ,DataPagamento"
        Ssql = Ssql & vbCrLf & " ,ImportoPagamento"
        Ssql = Ssql & vbCrLf & " ,Note"
        Ssql = Ssql & vbCrLf & " ,IDPagamento"
        Ssql = Ssql & vbCrLf & " ,IDBanca"
        Ssql = Ssql & vbCrLf & " ,Pagato"
        Ssql = Ssql & vbCrLf & " ,DataPagato"
        Ssql = Ssql & vbCrLf & " ,ImportoPagato"
        Ssql = Ssql & vbCrLf & " ,idprogettoRendiconto"
        Ssql = Ssql & vbCrLf & " ,idTransazione"
        Ssql = Ssql & vbCrLf & " ,idsede"


        Ssql = Ssql & vbCrLf & " from [" & Nome_Db & "].[dbo].[AltriDebitiPagamenti]"

        Call CreaEseguiSpExport(Ssql)


        Exit Sub



Errore:
        MsgBox(Err.Description)

        Resume Next
    End Sub

    ''' <summary>
    ''' Copies every AltriPagamenti row unfiltered.
    ''' </summary>
    Public Sub Export_AltriPagamenti(ByRef Nome_Database As String, ByRef C_Sede As Double)


        On Error GoTo Errore

        Err.Clear()

        Ssql = ""
        Ssql = Ssql & vbCrLf & "INSERT INTO [" & Nome_Database & "].[dbo].[AltriPagamenti] ("
        Ssql = Ssql & vbCrLf & "IdDebito"
        Ssql = Ssql & vbCrLf & " ,NRrate"
        Ssql = Ssql & vbCrLf & " ,RataNr"
        Ssql = Ssql & vbCrLf & " ,IdData"
        Ssql = Ssql & vbCrLf & " ,DataPagamento"
        Ssql = Ssql & vbCrLf & " ,ImportoPagamento"
        Ssql = Ssql & vbCrLf & " ,Note"
        Ssql = Ssql & vbCrLf & " ,IDPagamento"
        Ssql = Ssql & vbCrLf & " ,IDBanca"
        Ssql = Ssql & vbCrLf & " ,Pagato"
        Ssql = Ssql & vbCrLf & " ,importopagato"
        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & "IdDebito"
        Ssql = Ssql & vbCrLf & " ,NRrate"
        Ssql = Ssql & vbCrLf & " ,RataNr"
        Ssql = Ssql & vbCrLf & " ,IdData"
        Ssql = Ssql & vbCrLf & " ,DataPagamento"
        Ssql = Ssql & vbCrLf & " ,ImportoPagamento"
        Ssql = Ssql & vbCrLf & " ,Note"
        Ssql = Ssql & vbCrLf & " ,IDPagamento"
        Ssql = Ssql & vbCrLf & " ,IDBanca"
        Ssql = Ssql & vbCrLf & " ,Pagato"
        Ssql = Ssql & vbCrLf & " ,importopagato"


        Ssql = Ssql & vbCrLf & " from [" & Nome_Db & "].[dbo].[AltriPagamenti]"

        Call CreaEseguiSpExport(Ssql)


        Exit Sub



Errore:
        MsgBox(Err.Description)

        Resume Next
    End Sub

    ''' <summary>
    ''' Copies account-area links only for accounts already present in the target Conti, then
    ''' deletes target links whose idconto has no Conti match.
    ''' </summary>
    Public Sub Export_AreaBilOng(ByRef Nome_Database As String, ByRef C_Sede As Double)


        On Error GoTo Errore

        Err.Clear()

        Ssql = ""
        Ssql = Ssql & vbCrLf & "INSERT INTO [" & Nome_Database & "].[dbo].[AreaBilOng] ("
        Ssql = Ssql & vbCrLf & "IdConto"
        Ssql = Ssql & vbCrLf & " ,IdAreaBil"
        Ssql = Ssql & vbCrLf & " , IdAreaEts "
        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & "IdConto"
        Ssql = Ssql & vbCrLf & " ,IdAreaBil"
        Ssql = Ssql & vbCrLf & " , IdAreaEts "
        Ssql = Ssql & vbCrLf & " from [" & Nome_Db & "].[dbo].[AreaBilOng]"
        Ssql = Ssql & vbCrLf & " where "
        ' Checks the target database's Conti, so Conti must be exported before this routine for
        ' any row to pass.
        Ssql = Ssql & vbCrLf & " Exists ( select idconto  "
        Ssql = Ssql & vbCrLf & " from [" & Nome_Database & "].[dbo].[Conti]"
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " idconto = [" & Nome_Db & "].[dbo].[AreaBilOng].idconto"
        Ssql = Ssql & vbCrLf & ")"

        ' The insert and the delete go out as two separate calls. If the insert fails, Resume Next
        ' still lets the delete run.
        Call CreaEseguiSpExport(Ssql)

        'elimino gli orfani
        Ssql = " delete "
        Ssql = Ssql & vbCrLf & "FROM [" & Nome_Database & "].[dbo].[AreaBilOng]"
        ' The delete works only on the target database, so it also removes links that were already
        ' there before this run and point to missing accounts.
        Ssql = Ssql & vbCrLf & "WHERE   not exists (select idconto FROM [" & Nome_Database & "].[dbo].[Conti] where idconto= [" & Nome_Database & "].[dbo].[AreaBilOng].idconto)"

        Call CreaEseguiSpExport(Ssql)

        Exit Sub



Errore:
        MsgBox(Err.Description)

        Resume Next
    End Sub

End Module
