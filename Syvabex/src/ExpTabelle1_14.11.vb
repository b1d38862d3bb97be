' Copies rows of several tables from the database named by ApriDbSede.Nome_Db into the database
' passed as Nome_Database, one table per Sub, by building a single INSERT ... SELECT statement in
' the shared Ssql string and handing it to CreaEseguiSpExport. Each column list appears twice,
' once for the INSERT and once for the SELECT, and SQL pairs the two lists by position, so they
' must stay in the same order. cashbalance and Cespiti rows are narrowed by a WHERE clause chosen
' from the ExportField, ExportBranch, ExportCountry, ExportArea and CondividiSedi flags and the
' site id C_Sede. CespitiAmmortamenti and CespitiOfferte select rows by whether their IdCespite is
' already in the destination Cespiti, so Export_Cespiti has to run before them.
' CespitiConservazione and contatoreND are copied whole, and every Sub shows an error in a message
' box and then resumes at the next statement.
Partial Module ExpTabelle1_14
    ''' <summary>
    ''' Copies cashbalance rows for the scope picked by the export flags. The WHERE text is wrapped
    ''' in a parenthesis opened just below and closed before execution, so each branch only has to
    ''' supply the condition itself.
    ''' </summary>
    Public Sub Export_cashbalance(ByRef Nome_Database As String, ByRef C_Sede As Double)
        ' Any runtime error jumps to Err_gen, and Resume Next there returns to the statement after
        ' the failing one, so the Sub carries on with its remaining steps instead of stopping.
        On Error GoTo Err_gen

        Err.Clear()
        ' Ssql is shared with the other exports, so it is emptied before each statement is built.
        ' Every fragment is appended with a leading vbCrLf, which puts the pieces on separate
        ' lines of the SQL text and keeps neighbouring tokens from running together.
        Ssql = ""

        ' The target table is qualified with the destination database name and the dbo schema,
        ' while the SELECT below reads the same table from ApriDbSede.Nome_Db, so one statement
        ' refers to both databases by three-part names.
        Ssql = Ssql & vbCrLf & "INSERT INTO [" & Nome_Database & "].[dbo].[cashbalance] ("


        Ssql = Ssql & vbCrLf & "Date"

        Ssql = Ssql & vbCrLf & " ,Description"

        Ssql = Ssql & vbCrLf & " ,Bank"

        Ssql = Ssql & vbCrLf & " ,Cash"

        Ssql = Ssql & vbCrLf & " ,CashOnField"

        Ssql = Ssql & vbCrLf & " ,Suspenses"

        Ssql = Ssql & vbCrLf & " ,IdSede"
        Ssql = Ssql & vbCrLf & " ,IdValuta"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"
        Ssql = Ssql & vbCrLf & " ,Idprogetto"

        Ssql = Ssql & vbCrLf & " )"

        ' The SELECT list repeats the INSERT columns in the same order. Adding or moving a column
        ' means editing both lists identically; otherwise values land in the wrong target column
        ' or the column counts no longer match.
        Ssql = Ssql & vbCrLf & " Select "
        Ssql = Ssql & vbCrLf & "Date"

        Ssql = Ssql & vbCrLf & " ,Description"

        Ssql = Ssql & vbCrLf & " ,Bank"

        Ssql = Ssql & vbCrLf & " ,Cash"

        Ssql = Ssql & vbCrLf & " ,CashOnField"

        Ssql = Ssql & vbCrLf & " ,Suspenses"

        Ssql = Ssql & vbCrLf & " ,IdSede"
        Ssql = Ssql & vbCrLf & " ,IdValuta"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"
        Ssql = Ssql & vbCrLf & " ,Idprogetto"
        Ssql = Ssql & vbCrLf & " from [" & Syvabex.ApriDbSede.Nome_Db & "].[dbo].[cashbalance]"
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " (  "


        ' Flag precedence here: ExportField first, then ExportBranch, then ExportCountry, then
        ' ExportArea, with a single-site filter as the fallback. Only the first true flag in that
        ' order decides the clause.
        If ExportField = True Then
            Ssql = Ssql & vbCrLf & "" & ""
            ' C_Sede is written into the text as its string form. For example, C_Sede = 12 makes
            ' the statement end with where ( idsede = 12 ).
            Ssql = Ssql & vbCrLf & " idsede = " & C_Sede
            'filtra per lo stesso paese
        Else
            If ExportBranch = True Then
                Ssql = Ssql & vbCrLf & "" & ""
                Ssql = Ssql & vbCrLf & " idsede = " & C_Sede

                ' With shared sites, the text returned by StringaSedeExport for this table and
                ' column is appended right after the equality, still inside the parentheses, so it
                ' becomes part of the same condition.
                If Syvabex.CondividiSedi = True Then
                    Ssql = Ssql & vbCrLf & StringaSedeExport("cashbalance", "idsede", C_Sede)
                End If

            Else
                If Syvabex.ExportCountry = True Then
                    ' Country mode does not use C_Sede. A row qualifies when its idsede appears in
                    ' elencosedi with IdStato equal to Id_Stato, and the subquery is correlated
                    ' through the fully qualified source table name. ApriDbSede.Stringa serves as
                    ' a scratch buffer and is overwritten here.
                    Syvabex.ApriDbSede.Stringa = " exists (Select IdSede FROM [" & Syvabex.ApriDbSede.Nome_Db & "].[dbo].[elencosedi] A"
                    Syvabex.ApriDbSede.Stringa = Syvabex.ApriDbSede.Stringa & vbCrLf & " where  " 'filtra per singola sede o tutte le figlie
                    Syvabex.ApriDbSede.Stringa = Syvabex.ApriDbSede.Stringa & vbCrLf & " (A.IdStato = " & Syvabex.Id_Stato & ")" _
                    & " And ([" & Syvabex.ApriDbSede.Nome_Db & "].[dbo].[cashbalance].idsede = A.idsede))"

                    Ssql = Ssql & vbCrLf & "" & Syvabex.ApriDbSede.Stringa
                Else
                    If Syvabex.ExportArea = True Then
                        Ssql = Ssql & vbCrLf & "" & ""
                        ' Area mode keeps the site's own rows and appends the text from
                        ' StringaSedeExportAreaGeo after a space, inside the same parentheses.
                        Ssql = Ssql & vbCrLf & "  idsede = " & C_Sede & " " & StringaSedeExportAreaGeo("cashbalance", "idsede")
                    Else
                        Ssql = Ssql & vbCrLf & "" & ""
                        ' Fallback when no scope flag is set: the same clause as branch mode, with
                        ' the site's own rows plus the shared-site text when CondividiSedi is on.
                        Ssql = Ssql & vbCrLf & " idsede = " & C_Sede
                        If Syvabex.CondividiSedi = True Then
                            Ssql = Ssql & vbCrLf & StringaSedeExport("cashbalance", "idsede", C_Sede)
                        End If
                    End If

                End If
            End If
        End If


        ' Closes the parenthesis opened after where; every branch above leaves it open.
        Ssql = Ssql & vbCrLf & ")"

        ' The finished statement goes to CreaEseguiSpExport, and Exit Sub keeps normal flow from
        ' falling into the handler below.
        CreaEseguiSpExport(Ssql)
        Exit Sub
Err_gen:
        ' After the message, Resume Next goes back to the statement following the one that raised
        ' the error, so the export continues with whatever comes next.
        MsgBox(Err.Description)
        Resume Next
    End Sub

    ''' <summary>
    ''' Copies Cespiti rows. A row belongs to site C_Sede when any of IdField, IdSedeCompetenza,
    ''' IdSedeLocale or IdSede equals it. The scope flags can widen that set through area
    ''' subqueries, and a final EXISTS on Partitadoppia adds further rows whatever the flags select.
    ''' </summary>
    Public Sub Export_Cespiti(ByRef Nome_Database As String, ByRef C_Sede As Double)
        On Error GoTo Err_gen

        Err.Clear()
        Ssql = ""

        Ssql = Ssql & vbCrLf & "INSERT INTO [" & Nome_Database & "].[dbo].[Cespiti] ("

        Ssql = Ssql & vbCrLf & "IdCespite"
        Ssql = Ssql & vbCrLf & " ,NumeroTransazione"
        Ssql = Ssql & vbCrLf & " ,IdSede"
        Ssql = Ssql & vbCrLf & " ,IdOrigine"
        Ssql = Ssql & vbCrLf & " ,IdField"
        Ssql = Ssql & vbCrLf & " ,DataInizioProcedura"
        Ssql = Ssql & vbCrLf & " ,DataAcquisto"
        Ssql = Ssql & vbCrLf & " ,DataInstallazione"
        Ssql = Ssql & vbCrLf & " ,IdProgetto"
        Ssql = Ssql & vbCrLf & " ,IDConto"
        Ssql = Ssql & vbCrLf & " ,IDContatto"
        Ssql = Ssql & vbCrLf & " ,Marca"
        Ssql = Ssql & vbCrLf & " ,Descrizione"
        Ssql = Ssql & vbCrLf & " ,IdValuta"
        Ssql = Ssql & vbCrLf & " ,PrezzoUnitario"
        Ssql = Ssql & vbCrLf & " ,Quantità"
        Ssql = Ssql & vbCrLf & " ,QuotaAmm"
        Ssql = Ssql & vbCrLf & " ,QuotaAmmAcc"
        Ssql = Ssql & vbCrLf & " ,Importo"
        Ssql = Ssql & vbCrLf & " ,Euro"
        Ssql = Ssql & vbCrLf & " ,IDFondo"
        Ssql = Ssql & vbCrLf & " ,DataTransazione"
        Ssql = Ssql & vbCrLf & " ,NumeroFattura"
        Ssql = Ssql & vbCrLf & " ,Titolo"
        Ssql = Ssql & vbCrLf & " ,IDCondizioni"
        Ssql = Ssql & vbCrLf & " ,IDCQuota"
        Ssql = Ssql & vbCrLf & " ,IdSedeCompetenza"
        Ssql = Ssql & vbCrLf & "  ,IdSedeLocale"
        Ssql = Ssql & vbCrLf & " )"

        Ssql = Ssql & vbCrLf & " Select "
        Ssql = Ssql & vbCrLf & "IdCespite"
        Ssql = Ssql & vbCrLf & " ,NumeroTransazione"
        Ssql = Ssql & vbCrLf & " ,IdSede"
        Ssql = Ssql & vbCrLf & " ,IdOrigine"
        Ssql = Ssql & vbCrLf & " ,IdField"
        Ssql = Ssql & vbCrLf & " ,DataInizioProcedura"
        Ssql = Ssql & vbCrLf & " ,DataAcquisto"
        Ssql = Ssql & vbCrLf & " ,DataInstallazione"
        Ssql = Ssql & vbCrLf & " ,IdProgetto"
        Ssql = Ssql & vbCrLf & " ,IDConto"
        Ssql = Ssql & vbCrLf & " ,IDContatto"
        Ssql = Ssql & vbCrLf & " ,Marca"
        Ssql = Ssql & vbCrLf & " ,Descrizione"
        Ssql = Ssql & vbCrLf & " ,IdValuta"
        Ssql = Ssql & vbCrLf & " ,PrezzoUnitario"
        Ssql = Ssql & vbCrLf & " ,Quantità"
        Ssql = Ssql & vbCrLf & " ,QuotaAmm"
        Ssql = Ssql & vbCrLf & " ,QuotaAmmAcc"
        Ssql = Ssql & vbCrLf & " ,Importo"
        Ssql = Ssql & vbCrLf & " ,Euro"
        Ssql = Ssql & vbCrLf & " ,IDFondo"
        Ssql = Ssql & vbCrLf & " ,DataTransazione"
        Ssql = Ssql & vbCrLf & " ,NumeroFattura"
        Ssql = Ssql & vbCrLf & " ,Titolo"
        Ssql = Ssql & vbCrLf & " ,IDCondizioni"
        Ssql = Ssql & vbCrLf & " ,IDCQuota"
        Ssql = Ssql & vbCrLf & " ,IdSedeCompetenza"
        Ssql = Ssql & vbCrLf & "  ,IdSedeLocale"
        Ssql = Ssql & vbCrLf & " from [" & ApriDbSede.Nome_Db & "].[dbo].[Cespiti]"
        ' Unlike cashbalance, this WHERE has no outer parenthesis. Each branch writes Or-joined
        ' conditions, and the Partitadoppia test is later appended after them with another Or.
        Ssql = Ssql & vbCrLf & " where "

        ' Precedence differs from Export_cashbalance: ExportField, then ExportCountry, then
        ' ExportBranch, then ExportArea, then the fallback.
        If ExportField = True Then
            Ssql = Ssql & vbCrLf & "" & ""
            ' With C_Sede = 12 these lines produce ([IdField] = 12) Or ([IdSedeCompetenza] = 12)
            ' Or ([IdSedeLocale] = 12) Or ([IdSede] = 12).
            Ssql = Ssql & vbCrLf & " ([IdField] = " & C_Sede
            Ssql = Ssql & vbCrLf & ") Or ("
            Ssql = Ssql & vbCrLf & "[IdSedeCompetenza] = " & C_Sede
            Ssql = Ssql & vbCrLf & ") Or ("
            Ssql = Ssql & vbCrLf & "[IdSedeLocale] = " & C_Sede
            Ssql = Ssql & vbCrLf & ") Or ("
            Ssql = Ssql & vbCrLf & "[IdSede] = " & C_Sede
            Ssql = Ssql & vbCrLf & ")"
            'filtra per lo stesso paese
        Else
            If ExportCountry = True Then
                ' Country mode matches only IdSedeCompetenza against elencosedi rows whose IdStato
                ' is Id_Stato; the other three site columns are not consulted in this branch.
                ApriDbSede.Stringa = " exists (Select IdSede FROM [" & ApriDbSede.Nome_Db & "].[dbo].[elencosedi] A"
                ApriDbSede.Stringa = ApriDbSede.Stringa & vbCrLf & " where  " 'filtra per singola sede o tutte le figlie
                ApriDbSede.Stringa = ApriDbSede.Stringa & vbCrLf & " (A.IdStato = " & Id_Stato & ")" _
                & " And ([" & ApriDbSede.Nome_Db & "].[dbo].[Cespiti].IdSedeCompetenza = A.idsede))"
                Ssql = Ssql & vbCrLf & "" & ApriDbSede.Stringa

            Else
                If ExportBranch = True Then
                    ' Branch mode with shared sites keeps the four direct matches. An Or EXISTS
                    ' over areegeografiche is then added, so this widens the result rather than
                    ' narrowing it.
                    If CondividiSedi = True Then
                        Ssql = Ssql & vbCrLf & " ([IdField] = " & C_Sede
                        Ssql = Ssql & vbCrLf & ") Or ("
                        Ssql = Ssql & vbCrLf & "[IdSedeCompetenza] = " & C_Sede
                        Ssql = Ssql & vbCrLf & ") Or ("
                        Ssql = Ssql & vbCrLf & "[IdSede] = " & C_Sede
                        Ssql = Ssql & vbCrLf & ") Or ("
                        Ssql = Ssql & vbCrLf & "[IdSedeLocale] = " & C_Sede
                        Ssql = Ssql & vbCrLf & ")"


                        'e solo quella padre e le figlie
                        ApriDbSede.Stringa = " Or exists(Select IdSede FROM [" & ApriDbSede.Nome_Db & "].[dbo].[areegeografiche] A"
                        ' The area subquery accepts a row when any of its four site columns equals
                        ' IdSedePrincipale or IdSede of an area row. Example: an area row with
                        ' IdSedePrincipale = 12 and IdSede = 30 lets a Cespiti row with IdField =
                        ' 30 through when C_Sede is 12.
                        ApriDbSede.Stringa = ApriDbSede.Stringa & vbCrLf & " where  (" 'filtra per singola sede o tutte le figlie
                        ApriDbSede.Stringa = ApriDbSede.Stringa & vbCrLf & " (A.IdSedePrincipale = [" & ApriDbSede.Nome_Db & "].[dbo].[Cespiti].IdSede)"
                        ApriDbSede.Stringa = ApriDbSede.Stringa & vbCrLf & " Or  (A.IdSedePrincipale = [" & ApriDbSede.Nome_Db & "].[dbo].[Cespiti].IdSedeCompetenza)"
                        ApriDbSede.Stringa = ApriDbSede.Stringa & vbCrLf & " Or  (A.IdSedePrincipale = [" & ApriDbSede.Nome_Db & "].[dbo].[Cespiti].IdField)"
                        ApriDbSede.Stringa = ApriDbSede.Stringa & vbCrLf & " Or  (A.IdSedePrincipale = [" & ApriDbSede.Nome_Db & "].[dbo].[Cespiti].idSedeLocale)"
                        ApriDbSede.Stringa = ApriDbSede.Stringa & vbCrLf & " Or  (A.IdSede = [" & ApriDbSede.Nome_Db & "].[dbo].[Cespiti].IdSede)"
                        ApriDbSede.Stringa = ApriDbSede.Stringa & vbCrLf & " Or  (A.IdSede = [" & ApriDbSede.Nome_Db & "].[dbo].[Cespiti].IdSedeCompetenza)"
                        ApriDbSede.Stringa = ApriDbSede.Stringa & vbCrLf & " Or  (A.IdSede = [" & ApriDbSede.Nome_Db & "].[dbo].[Cespiti].IdField)"
                        ApriDbSede.Stringa = ApriDbSede.Stringa & vbCrLf & " Or  (A.IdSede = [" & ApriDbSede.Nome_Db & "].[dbo].[Cespiti].IdSedeLocale)"

                        ApriDbSede.Stringa = ApriDbSede.Stringa & vbCrLf & " )"

                        ' This And sits outside the inner Or group closed just above, so the
                        ' C_Sede restriction on the area row applies to every column comparison.
                        ApriDbSede.Stringa = ApriDbSede.Stringa & vbCrLf & " And  (a.IdSedePrincipale=" & C_Sede & " Or a.IdSede=" & C_Sede & "))"

                        Ssql = Ssql & vbCrLf & "" & ApriDbSede.Stringa
                    Else
                        ' Branch mode without shared sites keeps only the four direct matches.
                        Ssql = Ssql & vbCrLf & "" & ""
                        Ssql = Ssql & vbCrLf & "([IdField] = " & C_Sede
                        Ssql = Ssql & vbCrLf & ") Or ("
                        Ssql = Ssql & vbCrLf & "[IdSedecompetenza] = " & C_Sede
                        Ssql = Ssql & vbCrLf & ") Or ("
                        Ssql = Ssql & vbCrLf & "[IdSedeLocale] = " & C_Sede
                        Ssql = Ssql & vbCrLf & ") Or ("
                        Ssql = Ssql & vbCrLf & "[IdSede] = " & C_Sede
                        Ssql = Ssql & vbCrLf & ")"
                    End If

                Else
                    ' Area mode uses the same area-table subquery but makes six comparisons. It
                    ' compares IdSede, IdSedeCompetenza and IdField, leaving IdSedeLocale out.
                    If Syvabex.ExportArea = True Then
                        Ssql = Ssql & vbCrLf & "([IdField] = " & C_Sede
                        Ssql = Ssql & vbCrLf & ") Or ("
                        Ssql = Ssql & vbCrLf & "[IdSedecompetenza] = " & C_Sede
                        Ssql = Ssql & vbCrLf & ") Or ("
                        Ssql = Ssql & vbCrLf & "[IdSedeLocale] = " & C_Sede
                        Ssql = Ssql & vbCrLf & ") Or ("
                        Ssql = Ssql & vbCrLf & "[IdSede] = " & C_Sede
                        Ssql = Ssql & vbCrLf & ")"

                        'e solo quella padre e le figlie
                        ApriDbSede.Stringa = " Or exists(Select IdSede FROM [" & ApriDbSede.Nome_Db & "].[dbo].[areegeografiche] A"
                        ApriDbSede.Stringa = ApriDbSede.Stringa & vbCrLf & " where  (" 'filtra per singola sede o tutte le figlie
                        ApriDbSede.Stringa = ApriDbSede.Stringa & vbCrLf & " (A.IdSedePrincipale = [" & ApriDbSede.Nome_Db & "].[dbo].[Cespiti].IdSede)"
                        ApriDbSede.Stringa = ApriDbSede.Stringa & vbCrLf & " Or  (A.IdSedePrincipale = [" & ApriDbSede.Nome_Db & "].[dbo].[Cespiti].IdSedeCompetenza)"
                        ApriDbSede.Stringa = ApriDbSede.Stringa & vbCrLf & " Or  (A.IdSedePrincipale = [" & ApriDbSede.Nome_Db & "].[dbo].[Cespiti].IdField)"
                        ApriDbSede.Stringa = ApriDbSede.Stringa & vbCrLf & " Or  (A.IdSede = [" & ApriDbSede.Nome_Db & "].[dbo].[Cespiti].IdSede)"
                        ApriDbSede.Stringa = ApriDbSede.Stringa & vbCrLf & " Or  (A.IdSede = [" & ApriDbSede.Nome_Db & "].[dbo].[Cespiti].IdSedeCompetenza)"
                        ApriDbSede.Stringa = ApriDbSede.Stringa & vbCrLf & " Or  (A.IdSede = [" & ApriDbSede.Nome_Db & "].[dbo].[Cespiti].IdField)"

                        ApriDbSede.Stringa = ApriDbSede.Stringa & vbCrLf & " )"

                        ' Area rows are limited by idareageo = Id_Area rather than by C_Sede, so
                        ' every site of that area can contribute rows.
                        ApriDbSede.Stringa = ApriDbSede.Stringa & vbCrLf & " And (A.idareageo= " & Syvabex.Id_Area & "))"


                        Ssql = Ssql & vbCrLf & "" & ApriDbSede.Stringa
                    Else
                        ' Fallback with shared sites: the same subquery as in branch mode, but
                        ' with the six comparisons that leave IdSedeLocale out, and restricted to
                        ' area rows whose IdSedePrincipale or IdSede is C_Sede.
                        If CondividiSedi = True Then
                            Ssql = Ssql & vbCrLf & " ([IdField] = " & C_Sede
                            Ssql = Ssql & vbCrLf & ") Or ("
                            Ssql = Ssql & vbCrLf & "[IdSedeCompetenza] = " & C_Sede
                            Ssql = Ssql & vbCrLf & ") Or ("
                            Ssql = Ssql & vbCrLf & "[IdSedeLocale] = " & C_Sede
                            Ssql = Ssql & vbCrLf & ") Or ("
                            Ssql = Ssql & vbCrLf & "[IdSede] = " & C_Sede
                            Ssql = Ssql & vbCrLf & ")"


                            'e solo quella padre e le figlie
                            ApriDbSede.Stringa = " Or exists(Select IdSede FROM [" & ApriDbSede.Nome_Db & "].[dbo].[areegeografiche] A"
                            ApriDbSede.Stringa = ApriDbSede.Stringa & vbCrLf & " where  (" 'filtra per singola sede o tutte le figlie
                            ApriDbSede.Stringa = ApriDbSede.Stringa & vbCrLf & " (A.IdSedePrincipale = [" & ApriDbSede.Nome_Db & "].[dbo].[Cespiti].IdSede)"
                            ApriDbSede.Stringa = ApriDbSede.Stringa & vbCrLf & " Or  (A.IdSedePrincipale = [" & ApriDbSede.Nome_Db & "].[dbo].[Cespiti].IdSedeCompetenza)"
                            ApriDbSede.Stringa = ApriDbSede.Stringa & vbCrLf & " Or  (A.IdSedePrincipale = [" & ApriDbSede.Nome_Db & "].[dbo].[Cespiti].IdField)"
                            ApriDbSede.Stringa = ApriDbSede.Stringa & vbCrLf & " Or  (A.IdSede = [" & ApriDbSede.Nome_Db & "].[dbo].[Cespiti].IdSede)"
                            ApriDbSede.Stringa = ApriDbSede.Stringa & vbCrLf & " Or  (A.IdSede = [" & ApriDbSede.Nome_Db & "].[dbo].[Cespiti].IdSedeCompetenza)"
                            ApriDbSede.Stringa = ApriDbSede.Stringa & vbCrLf & " Or  (A.IdSede = [" & ApriDbSede.Nome_Db & "].[dbo].[Cespiti].IdField)"


                            ApriDbSede.Stringa = ApriDbSede.Stringa & vbCrLf & " )"

                            ApriDbSede.Stringa = ApriDbSede.Stringa & vbCrLf & " And  (a.IdSedePrincipale=" & C_Sede & " Or a.IdSede=" & C_Sede & "))"


                            Ssql = Ssql & vbCrLf & "" & ApriDbSede.Stringa
                        Else
                            ' Fallback without shared sites keeps the four direct matches only.
                            Ssql = Ssql & vbCrLf & "" & ""
                            Ssql = Ssql & vbCrLf & "([IdField] = " & C_Sede
                            Ssql = Ssql & vbCrLf & ") Or ("
                            Ssql = Ssql & vbCrLf & "[IdSedecompetenza] = " & C_Sede
                            Ssql = Ssql & vbCrLf & ") Or ("
                            Ssql = Ssql & vbCrLf & "[IdSedeLocale] = " & C_Sede
                            Ssql = Ssql & vbCrLf & ") Or ("
                            Ssql = Ssql & vbCrLf & "[IdSede] = " & C_Sede
                            Ssql = Ssql & vbCrLf & ")"


                        End If
                    End If

                End If
            End If
        End If

        ' Appended after every branch: a Cespiti row is also copied when the source Partitadoppia
        ' holds a row with the same NumeroTransazione and IdSede. Because it joins with Or, this
        ' test only adds rows and never removes any.
        Ssql = Ssql & vbCrLf & " Or "
        Ssql = Ssql & vbCrLf & "  EXISTS"
        Ssql = Ssql & vbCrLf & "   (Select " _
        & "    pp.NumeroTransazione"
        Ssql = Ssql & vbCrLf & "       FROM  [" & ApriDbSede.Nome_Db & "].[dbo].[Partitadoppia] As pp "
        Ssql = Ssql & vbCrLf & "       WHERE      "
        Ssql = Ssql & vbCrLf & "       (pp.NumeroTransazione = [" & ApriDbSede.Nome_Db & "].[dbo].[Cespiti].NumeroTransazione) "
        Ssql = Ssql & vbCrLf & "       And (pp.IdSede = [" & ApriDbSede.Nome_Db & "].[dbo].[Cespiti].IdSede) "
        Ssql = Ssql & vbCrLf & " )"

        CreaEseguiSpExport(Ssql)
        Exit Sub

Err_gen:
        MsgBox(Err.Description)
        Resume Next
    End Sub
    ''' <summary>
    ''' Copies CespitiAmmortamenti rows whose IdCespite is already in the destination Cespiti, so
    ''' that table must be filled by Export_Cespiti first. If it is empty, only the Partitadoppia
    ''' test can select rows. C_Sede is accepted but not used in the statement.
    ''' </summary>
    Public Sub Export_CespitiAmmortamenti(ByRef Nome_Database As String, ByRef C_Sede As Double)
        On Error GoTo Err_gen

        Err.Clear()
        Ssql = ""

        Ssql = Ssql & vbCrLf & "INSERT INTO [" & Nome_Database & "].[dbo].[CespitiAmmortamenti] ("

        Ssql = Ssql & vbCrLf & "IdCespite"
        Ssql = Ssql & vbCrLf & " ,NumeroTransazione"
        Ssql = Ssql & vbCrLf & " ,IdSede"
        Ssql = Ssql & vbCrLf & " ,DataInizio"
        Ssql = Ssql & vbCrLf & " ,DataFine"
        Ssql = Ssql & vbCrLf & " ,IdProgetto"
        Ssql = Ssql & vbCrLf & " ,IDConto"
        Ssql = Ssql & vbCrLf & " ,IDCondizioni"
        Ssql = Ssql & vbCrLf & " ,Descrizione"
        Ssql = Ssql & vbCrLf & " ,IdValuta"
        Ssql = Ssql & vbCrLf & " ,Importo"
        Ssql = Ssql & vbCrLf & " ,Euro"
        Ssql = Ssql & vbCrLf & " ,IDCQuota"
        Ssql = Ssql & vbCrLf & " ,DataTransazione"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"
        Ssql = Ssql & vbCrLf & " )"

        Ssql = Ssql & vbCrLf & " Select "
        Ssql = Ssql & vbCrLf & "IdCespite"
        Ssql = Ssql & vbCrLf & " ,NumeroTransazione"
        Ssql = Ssql & vbCrLf & " ,IdSede"
        Ssql = Ssql & vbCrLf & " ,DataInizio"
        Ssql = Ssql & vbCrLf & " ,DataFine"
        Ssql = Ssql & vbCrLf & " ,IdProgetto"
        Ssql = Ssql & vbCrLf & " ,IDConto"
        Ssql = Ssql & vbCrLf & " ,IDCondizioni"
        Ssql = Ssql & vbCrLf & " ,Descrizione"
        Ssql = Ssql & vbCrLf & " ,IdValuta"
        Ssql = Ssql & vbCrLf & " ,Importo"
        Ssql = Ssql & vbCrLf & " ,Euro"
        Ssql = Ssql & vbCrLf & " ,IDCQuota"
        Ssql = Ssql & vbCrLf & " ,DataTransazione"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"
        Ssql = Ssql & vbCrLf & " from [" & ApriDbSede.Nome_Db & "].[dbo].[CespitiAmmortamenti]"
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " Exists ( Select IdCespite  "
        ' This subquery reads the destination database, not the source. The unqualified IdCespite
        ' refers to the destination Cespiti; the qualified one refers to the outer source row.
        Ssql = Ssql & vbCrLf & " from [" & Nome_Database & "].[dbo].[Cespiti]"
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " IdCespite = [" & ApriDbSede.Nome_Db & "].[dbo].[CespitiAmmortamenti].IdCespite"
        Ssql = Ssql & vbCrLf & ")"
        ' This is the same Partitadoppia test as in Export_Cespiti, matched on this table's
        ' NumeroTransazione and IdSede.
        Ssql = Ssql & vbCrLf & " Or "
        Ssql = Ssql & vbCrLf & "  EXISTS"
        Ssql = Ssql & vbCrLf & "   (Select " _
        & "    pp.NumeroTransazione"
        Ssql = Ssql & vbCrLf & "       FROM  [" & ApriDbSede.Nome_Db & "].[dbo].[Partitadoppia] As pp "
        Ssql = Ssql & vbCrLf & "       WHERE      "
        Ssql = Ssql & vbCrLf & "       (pp.NumeroTransazione = [" & ApriDbSede.Nome_Db & "].[dbo].[CespitiAmmortamenti].NumeroTransazione) "
        Ssql = Ssql & vbCrLf & "       And (pp.IdSede = [" & ApriDbSede.Nome_Db & "].[dbo].[CespitiAmmortamenti].IdSede) "
        Ssql = Ssql & vbCrLf & " )"

        CreaEseguiSpExport(Ssql)
        Exit Sub

Err_gen:
        MsgBox(Err.Description)
        Resume Next
    End Sub

    ''' <summary>
    ''' Copies every CespitiConservazione row with no WHERE clause, so neither the scope flags nor
    ''' C_Sede affect the result.
    ''' </summary>
    Public Sub Export_CespitiConservazione(ByRef Nome_Database As String, ByRef C_Sede As Double)
        On Error GoTo Err_gen

        Err.Clear()
        Ssql = ""

        Ssql = Ssql & vbCrLf & "INSERT INTO [" & Nome_Database & "].[dbo].[CespitiConservazione] ("

        Ssql = Ssql & vbCrLf & "ID"
        Ssql = Ssql & vbCrLf & " ,Descrizione"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"
        Ssql = Ssql & vbCrLf & " )"

        Ssql = Ssql & vbCrLf & " Select "
        Ssql = Ssql & vbCrLf & "ID"
        Ssql = Ssql & vbCrLf & " ,Descrizione"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"
        Ssql = Ssql & vbCrLf & " from [" & ApriDbSede.Nome_Db & "].[dbo].[CespitiConservazione]"

        CreaEseguiSpExport(Ssql)
        Exit Sub

Err_gen:
        MsgBox(Err.Description)
        Resume Next
    End Sub

    ''' <summary>
    ''' Copies CespitiOfferte rows only for IdCespite values already present in the destination
    ''' Cespiti, so it depends on Export_Cespiti having run. There is no Partitadoppia alternative
    ''' here, and C_Sede is not used.
    ''' </summary>
    Public Sub Export_CespitiOfferte(ByRef Nome_Database As String, ByRef C_Sede As Double)
        On Error GoTo Err_gen

        Err.Clear()
        Ssql = ""

        Ssql = Ssql & vbCrLf & "INSERT INTO [" & Nome_Database & "].[dbo].[CespitiOfferte] ("

        Ssql = Ssql & vbCrLf & "IdCespite"
        Ssql = Ssql & vbCrLf & " ,IdTipoOfferta"
        Ssql = Ssql & vbCrLf & " ,IDContatto"
        Ssql = Ssql & vbCrLf & " ,DataOfferta"
        Ssql = Ssql & vbCrLf & " ,Approvata"
        Ssql = Ssql & vbCrLf & " ,DataApprovazione"
        Ssql = Ssql & vbCrLf & " ,Description"
        Ssql = Ssql & vbCrLf & " ,IdValuta"
        Ssql = Ssql & vbCrLf & " ,Importo"
        Ssql = Ssql & vbCrLf & " ,Euro"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"
        Ssql = Ssql & vbCrLf & " )"

        Ssql = Ssql & vbCrLf & " Select "
        Ssql = Ssql & vbCrLf & "IdCespite"
        Ssql = Ssql & vbCrLf & " ,IdTipoOfferta"
        Ssql = Ssql & vbCrLf & " ,IDContatto"
        Ssql = Ssql & vbCrLf & " ,DataOfferta"
        Ssql = Ssql & vbCrLf & " ,Approvata"
        Ssql = Ssql & vbCrLf & " ,DataApprovazione"
        Ssql = Ssql & vbCrLf & " ,Description"
        Ssql = Ssql & vbCrLf & " ,IdValuta"
        Ssql = Ssql & vbCrLf & " ,Importo"
        Ssql = Ssql & vbCrLf & " ,Euro"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"
        Ssql = Ssql & vbCrLf & " from [" & ApriDbSede.Nome_Db & "].[dbo].[CespitiOfferte]"
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " Exists ( Select IdCespite  "
        ' The existence check reads the destination database, so the filter follows what has
        ' already been exported rather than the source data.
        Ssql = Ssql & vbCrLf & " from [" & Nome_Database & "].[dbo].[Cespiti]"
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " IdCespite = [" & ApriDbSede.Nome_Db & "].[dbo].[CespitiOfferte].IdCespite"
        Ssql = Ssql & vbCrLf & ")"

        CreaEseguiSpExport(Ssql)
        Exit Sub

Err_gen:
        MsgBox(Err.Description)
        Resume Next
    End Sub
    ''' <summary>
    ''' Copies the whole contatoreND table with no filter; unlike the other Subs it takes only the
    ''' destination database name.
    ''' </summary>
    Public Sub Export_contatoreND(ByRef Nome_Database As String)
        On Error GoTo Err_gen

        Err.Clear()
        Ssql = ""

        Ssql = Ssql & vbCrLf & "INSERT INTO [" & Nome_Database & "].[dbo].[contatoreND] ("

        Ssql = Ssql & vbCrLf & "Contatore"
        Ssql = Ssql & vbCrLf & " ,IdDate"
        Ssql = Ssql & vbCrLf & " ,Descrizione"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"
        Ssql = Ssql & vbCrLf & " ,Anno"
        Ssql = Ssql & vbCrLf & " )"

        Ssql = Ssql & vbCrLf & " Select "
        Ssql = Ssql & vbCrLf & "Contatore"
        Ssql = Ssql & vbCrLf & " ,IdDate"
        Ssql = Ssql & vbCrLf & " ,Descrizione"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"
        Ssql = Ssql & vbCrLf & " ,Anno"
        Ssql = Ssql & vbCrLf & " from [" & ApriDbSede.Nome_Db & "].[dbo].[contatoreND]"

        ' The statement is executed the same way as the others, and an error again shows a message
        ' and then continues with the next statement.
        CreaEseguiSpExport(Ssql)
        Exit Sub

Err_gen:
        MsgBox(Err.Description)
        Resume Next
    End Sub
End Module
