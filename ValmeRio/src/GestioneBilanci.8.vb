' Builds a SQL Server view named EstrazioneStampaMsc, which extracts ledger movements for a report
' between two dates. It drops any previous view, assembles the CREATE VIEW text by string
' concatenation, and runs it through EseguiSqlComm. Besides its parameters, the text depends on
' shared module state: NomeContabilità, Id_Area and Escluso. The columns and filters in the view
' therefore vary from call to call, so the view must be rebuilt before each report reads it.
Imports System
Imports System.Data.OleDb
Imports System.Math
Imports System.Globalization.CultureInfo
Imports System.Management

Partial Module GestioneBilanci

    ''' <summary>
    ''' The sub never assigns its ByRef arguments, so callers' variables are left unchanged. If the
    ''' dates or the currency code fail the IsNt test, the sub returns before the old view is
    ''' dropped, and the previous extraction stays in place.
    ''' </summary>
    Public Sub PreparaStampaMSC(ByRef DataIni As Date, ByRef DataFin As Date, ByRef C_Progetto As Double, ByRef IsoValuta As String, ByRef C_Sede As Double, ByRef Check3 As Integer, ByRef C_Stato As Double, ByRef C_Donor As String, ByRef Check1 As Integer, ByRef Check2 As Integer, ByRef Check7 As Integer)

        ' ottiene un bilancio  con organizzazione and sedi selezionati 

        If IsNt(DataIni) Then Exit Sub
        If IsNt(DataFin) Then Exit Sub
        If IsNt(IsoValuta) Then Exit Sub
        'PRENDERÀ SOLO LE SEDI SELEZIONATE E LORO ESTERO

        On Error GoTo errori

        ' Any error raised here goes to errori, which shows the message and resumes with the next
        ' statement. A failed DROP therefore does not stop the CREATE VIEW below.
        EseguiSqlComm("DROP view EstrazioneStampaMsc  ")


        Dim SQLCr As String

        SQLCr = "Create view EstrazioneStampaMsc as ("
        ' SQL Server accepts an ORDER BY inside a view only together with TOP, so TOP (100)
        ' PERCENT is what makes the ORDER BY at the end legal.
        SQLCr = SQLCr & vbCrLf & " SELECT  TOP (100) PERCENT "

        ' The currency code, the two dates and, later, the donor are written into the view as
        ' literal columns, so whoever reads the view can see the parameters it was built with.
        ' Doubling single quotes keeps a quote in the value from ending the literal.
        SQLCr = SQLCr & vbCrLf & "'" & Replace(IsoValuta, "'", "''") & "' as IsoValuta , "


        SQLCr = SQLCr & vbCrLf & "'" & DataIni & "' as Inizio , "
        SQLCr = SQLCr & vbCrLf & "'" & DataFin & "' as Fine , "


        SQLCr = SQLCr & vbCrLf & " OrdineBilancio.Ordine, "

        SQLCr = SQLCr & vbCrLf & " OrdineBilancio.IDMacro, "
        SQLCr = SQLCr & vbCrLf & " gruppicoge.IdGruppi, "

        SQLCr = SQLCr & vbCrLf & " OrdineBilancio.Natura, "

        SQLCr = SQLCr & vbCrLf & "  GruppiCogeRiclCee.Conto, "
        SQLCr = SQLCr & vbCrLf & " gruppicoge.Gruppi, "
        SQLCr = SQLCr & vbCrLf & " gruppicoge.Sottogruppi, "
        SQLCr = SQLCr & vbCrLf & " gruppicoge.BudgetItem , "
        SQLCr = SQLCr & vbCrLf & " Conti.Contoreport , "
        SQLCr = SQLCr & vbCrLf & " gruppicoge.Dettagli as NomeConto, "

        SQLCr = SQLCr & vbCrLf & " P.idprogettorendiconto,"
        SQLCr = SQLCr & vbCrLf & " P.dataTransazione, "

        SQLCr = SQLCr & vbCrLf & " P.Description, "
        SQLCr = SQLCr & vbCrLf & " P.Ref_Nr, "
        SQLCr = SQLCr & vbCrLf & " P.idValuta,"

        ' The names are crossed over: the source ImportoDepositi/ImportoPrelievi become
        ' Eurodepositi/europrelievi in the view, and the source Eurodepositi/europrelievi become
        ' DareBLoco/AvereBLoco.
        SQLCr = SQLCr & vbCrLf & " P.ImportoDepositi as Eurodepositi, "
        SQLCr = SQLCr & vbCrLf & " P.ImportoPrelievi as europrelievi, "

        SQLCr = SQLCr & vbCrLf & " P.Eurodepositi as DareBLoco, "
        SQLCr = SQLCr & vbCrLf & " P.europrelievi as AvereBLoco, "

        SQLCr = SQLCr & vbCrLf & " P.NumeroTransazione, "

        SQLCr = SQLCr & vbCrLf & " P.IDSede, "
        SQLCr = SQLCr & vbCrLf & " P.IDConto, "
        SQLCr = SQLCr & vbCrLf & " P.IDContatto, "
        SQLCr = SQLCr & vbCrLf & " P.NumeroFattura, "
        SQLCr = SQLCr & vbCrLf & " P.DataFattura, "

        SQLCr = SQLCr & vbCrLf & " P.idsedeamm as idsedecompetenza"

        ' These columns are added only when their filter is set, so code that reads the view
        ' cannot assume that Id_Sede, Donor, IdStato or idAreaBil exists.
        If Not IsNt(C_Sede) Then SQLCr = SQLCr & vbCrLf & ", " & C_Sede & " as Id_Sede"
        If Not IsNt(C_Donor) Then SQLCr = SQLCr & vbCrLf & ", '" & Replace(C_Donor, "'", "''") & "' as Donor"
        If Not IsNt(C_Stato) Then SQLCr = SQLCr & vbCrLf & ", " & C_Stato & " as IdStato"

        If Not IsNt(Id_Area) Then SQLCr = SQLCr & vbCrLf & ", " & Id_Area & " as idAreaBil"

        SQLCr = SQLCr & vbCrLf & " FROM "


        ' This is a nested join: OrdineBilancio and gruppicoge are joined first, then joined to
        ' conti on the group id by the ON clause two lines below.
        SQLCr = SQLCr & vbCrLf & "        conti INNER JOIN"

        SQLCr = SQLCr & vbCrLf & "        OrdineBilancio INNER JOIN"
        SQLCr = SQLCr & vbCrLf & "        gruppicoge ON OrdineBilancio.IDMacroContiCoge = gruppicoge.IDMacro "

        SQLCr = SQLCr & vbCrLf & "        ON conti.IdGruppoCoge = gruppicoge.IDGruppo "


        SQLCr = SQLCr & vbCrLf & "        INNER JOIN " & NomeContabilità & " AS P  ON  conti.IdConto =  P.IDConto "


        ' A LEFT JOIN keeps groups that have no matching reclassification row; for those groups
        ' Conto is NULL.
        SQLCr = SQLCr & vbCrLf & "         LEFT Join GruppiCogeRiclCee ON gruppicoge.IdGruppi = GruppiCogeRiclCee.IdCodice and "

        SQLCr = SQLCr & vbCrLf & "         GruppiCoge.IDMacro = GruppiCogeRiclCee.IDMacroContiCoge"

        SQLCr = SQLCr & vbCrLf & " WHERE "
        SQLCr = SQLCr & vbCrLf & " (conti.idmastro = 1 or conti.idmastro = 4) and  "
        SQLCr = SQLCr & vbCrLf & " P.DataTransazione Between "

        SQLCr = SQLCr & StringaData(DataIni)
        SQLCr = SQLCr & vbCrLf & " And "

        SQLCr = SQLCr & StringaData(DataFin)


        If Not IsNt(C_Stato) Then

            ' When a state is given, one of two helper fragments is used, both with alias P.
            ' SediBilAmm is chosen when Check7 is 0 and Escluso is False; SediBilSoloAmm is chosen
            ' otherwise.
            If Check7 = 0 And Escluso = False Then
                If Not IsNt(C_Stato) Then

                    StringaUtile = SediBilAmm("P", C_Stato)
                    'Secondo Check
                    SQLCr = SQLCr & vbCrLf & " and "
                    SQLCr = SQLCr & vbCrLf & StringaUtile
                End If

            Else
                If Not IsNt(C_Stato) Then

                    StringaUtile = SediBilSoloAmm("P", C_Stato)
                    'Secondo Check
                    SQLCr = SQLCr & vbCrLf & " and "
                    SQLCr = SQLCr & vbCrLf & StringaUtile
                End If

            End If


        Else

            If Not IsNt(C_Sede) Then

                ' When a seat is given without a state, only administrative-seat movements are
                ' kept if Escluso is set or Check7 is 1.
                If Escluso = True Or Check7 = 1 Then
                    'SE ESCLUSO allora solo i movimenti della sede amministrativa 

                    SQLCr = SQLCr & vbCrLf & " and ("

                    SQLCr = SQLCr & vbCrLf & " P.idsedeamm= " & C_Sede

                    SQLCr = SQLCr & vbCrLf & "   )"
                Else

                    ' For example, with C_Sede = 5 and Check2 = 0 this produces "and (
                    ' P.idsedecompetenza= 5 Or P.idsedeamm= 5 )". With Check2 = 1 the Or branch is
                    ' left out, and only the seat of competence matches.
                    SQLCr = SQLCr & vbCrLf & " and ("

                    SQLCr = SQLCr & vbCrLf & " P.idsedecompetenza= " & C_Sede


                    If Not Check2 = 1 Then

                        SQLCr = SQLCr & vbCrLf & "  Or "
                        SQLCr = SQLCr & vbCrLf & " P.idsedeamm= " & C_Sede
                    End If

                    SQLCr = SQLCr & vbCrLf & "   )"

                End If
            End If
        End If

        If Escluso = True Then
            ' The returned fragment is appended with no " and " in front, so it must supply its
            ' own leading operator.
            SQLCr = SQLCr & StampaRicevuta.ESoloLocoRifatta(C_Sede)

        End If
        ' CHECK 3 solo apertura /chiusura o un movimento in entrata o uscita 
        If Check3 = 1 Then
            ' This keeps a movement only if its transaction, with the same number at the same
            ' seat, has at least one line posted to the opening account.
            SQLCr = SQLCr & vbCrLf & " and ( EXISTS"
            SQLCr = SQLCr & vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
            SQLCr = SQLCr & vbCrLf & "  WHERE"

            SQLCr = SQLCr & vbCrLf & " B.NumeroTransazione =  P.NumeroTransazione"
            SQLCr = SQLCr & vbCrLf & " and B.idsede =  P.idsede"

            SQLCr = SQLCr & vbCrLf & " and ("

            SQLCr = SQLCr & vbCrLf & " b.idconto = " & Id_contoApertura()

            SQLCr = SQLCr & vbCrLf & " )))  "
        End If

        'L'ESTRATTO AVARÀ SOLO IL PROGETTO SELEZIONATO 

        If Not IsNt(C_Progetto) Then

            SQLCr = SQLCr & vbCrLf & " and ("

            SQLCr = SQLCr & vbCrLf & " P.idprogettorendiconto= " & C_Progetto
            SQLCr = SQLCr & vbCrLf & "   )"
        End If
        If Not IsNt(Id_Area) Then
            ' This keeps only movements whose project is linked to the current Id_Area in
            ' AreaBilProgetti.
            SQLCr = SQLCr & vbCrLf & " and exists ( Select idprogetto from AreaBilProgetti "
            SQLCr = SQLCr & vbCrLf & " where IdAreaBil =" & Id_Area
            SQLCr = SQLCr & vbCrLf & " and  "
            SQLCr = SQLCr & vbCrLf & " P.idprogettorendiconto= AreaBilProgetti.idprogetto"
            SQLCr = SQLCr & vbCrLf & "  ) "
        End If
        'd donatore 

        If Not IsNt(C_Donor) Then
            SQLCr = SQLCr & vbCrLf & " and ( EXISTS"
            SQLCr = SQLCr & vbCrLf & "   (SELECT  id FROM  progetti PR inner join finanziatore FN on PR.idFinanziatore = FN.idFinanziatore  "
            SQLCr = SQLCr & vbCrLf & "    WHERE"
            SQLCr = SQLCr & vbCrLf & "       (PR.id=  P.idprogettorendiconto)"
            SQLCr = SQLCr & vbCrLf & "       and ("
            ' Because LIKE is used, any wildcard characters in C_Donor work as patterns when
            ' matching the funder name.
            SQLCr = SQLCr & vbCrLf & "        FN.finanziatore like '" & Replace(C_Donor, "'", "''") & "'"
            SQLCr = SQLCr & vbCrLf & "   )))  "
        End If


        ' The ORDER BY follows the balance-sheet layout first (order, macro, group, budget item,
        ' report account), then contact, project, currency, date, transaction and seat.
        SQLCr = SQLCr & vbCrLf & " ORDER  BY "

        SQLCr = SQLCr & vbCrLf & " OrdineBilancio.Ordine, "
        SQLCr = SQLCr & vbCrLf & " OrdineBilancio.IDMacro, "

        SQLCr = SQLCr & vbCrLf & " gruppicoge.IdGruppi, "
        SQLCr = SQLCr & vbCrLf & " gruppicoge.BudgetItem , "

        SQLCr = SQLCr & vbCrLf & " Conti.Contoreport , "


        SQLCr = SQLCr & vbCrLf & " P.IDContatto, "

        SQLCr = SQLCr & vbCrLf & " P.idprogettorendiconto,"

        SQLCr = SQLCr & vbCrLf & " P.idValuta,"

        SQLCr = SQLCr & vbCrLf & " P.dataTransazione, "

        SQLCr = SQLCr & vbCrLf & " P.NumeroTransazione, "

        SQLCr = SQLCr & vbCrLf & " P.IDSede "

        ' This closing parenthesis matches the one opened after "as" in the CREATE VIEW line.
        SQLCr = SQLCr & vbCrLf & " ) "

        EseguiSqlComm(SQLCr)

        Exit Sub
errori:
        MsgBox(Err.Description)
        ' After the error message, execution resumes at the statement following the failing one. A
        ' failed CREATE therefore still ends normally, and no view exists until the next
        ' successful call.
        Resume Next

    End Sub

End Module
