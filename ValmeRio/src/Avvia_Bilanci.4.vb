' Rebuilds the BilancioSezioniContra table and fills it with a side-by-side balance layout taken
' from GruppiCogeRiclCee joined to OrdineBilancio. The routine drops and recreates the table, then
' works through four sections in a fixed order: the ones marked attivo, passivo, oneri and
' proventi. For each section the source records are read into rrcd2 and written through rrcd1.
' Attivo and oneri records are appended as new rows on the D columns. Passivo and proventi records
' then fill the A columns of the earliest matching row whose A side is still empty, so each of
' those sections must run after the one before it. Whenever the first letter of IdGroup changes, a
' "Total" row closes the previous group, and two final updates set IdAreaBil.
Imports ADODB

Partial Friend Class Avvia_Bilanci
	Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Takes no arguments; it reads the period from the DataInizio and DataFine controls and the
    ''' filters C_Sede, C_Coord, C_Donor and C_Stato, and shares sql, the Mem variables and the
    ''' progress counters across all four sections.
    ''' </summary>
    Private Sub CaricaBilancioCee()

        On Error Resume Next
        ' Under Resume Next, an error from the DROP (for example when the table does not exist
        ' yet) does not stop the routine, and the CREATE below then builds the table from scratch
        ' on every run.
        sql = " DROP TABLE [BilancioSezioniContra] "

        EseguiSqlComm(sql)

        'Aggiorno la tabella BilancioSezioniContra
        sql = " CREATE TABLE [BilancioSezioniContra] ("
        ' The identity ID records insertion order; later lookups sort by id so that, among equal
        ' candidates, the row created first is the one that gets paired.
        sql = sql & vbCrLf & "[ID] [int] IDENTITY(1,1) NOT NULL,"
        sql = sql & vbCrLf & "[IsoValuta] [nvarchar](5) NULL,"
        sql = sql & vbCrLf & "[DataInizio] [datetime] NULL,"
        sql = sql & vbCrLf & "[DataFine] [datetime] NULL,"
        sql = sql & vbCrLf & "[Ordine] [int] NULL,"
        sql = sql & vbCrLf & "[IDMacro] [int] NULL,"
        sql = sql & vbCrLf & "[IDMacroContiCogeD] [int] NULL,"
        sql = sql & vbCrLf & "[IdAreaBil] [int] NULL,"
        sql = sql & vbCrLf & "[IdProgettoRendiconto] [int] NULL,"
        sql = sql & vbCrLf & "[IdGroup] [nvarchar](20) NULL,"
        sql = sql & vbCrLf & "[IdGruppiD] [nvarchar](20) NULL,"
        sql = sql & vbCrLf & "[NaturaD] [nvarchar](250) NULL,"
        sql = sql & vbCrLf & "[ContoReportD] [nvarchar](20) NULL,"
        sql = sql & vbCrLf & "[MastroD] [nvarchar](250) NULL,"
        sql = sql & vbCrLf & "[ContoD] [nvarchar](250) NULL,"
        sql = sql & vbCrLf & "[SottocontoD] [nvarchar](250) NULL,"
        sql = sql & vbCrLf & "[ImportoD] [numeric](19, 2) NULL,"
        sql = sql & vbCrLf & "[ImportoSottocontoD] [numeric](19, 2) NULL,"
        sql = sql & vbCrLf & "[ImportoContoD] [numeric](19, 2) NULL,"

        ' The A columns mirror the D columns, so one row holds a left (D) entry and a right (A)
        ' entry side by side; attivo and oneri fill D, while passivo and proventi fill A.
        sql = sql & vbCrLf & "[IDMacroContiCogeA] [int] NULL,"
        sql = sql & vbCrLf & "[IdGruppiA] [nvarchar](20) NULL,"
        sql = sql & vbCrLf & "[NaturaA] [nvarchar](250) NULL,"
        sql = sql & vbCrLf & "[ContoReportA] [nvarchar](20) NULL,"
        sql = sql & vbCrLf & "[MastroA] [nvarchar](250) NULL,"
        sql = sql & vbCrLf & "[ContoA] [nvarchar](250) NULL,"
        sql = sql & vbCrLf & "[SottocontoA] [nvarchar](250) NULL,"
        sql = sql & vbCrLf & "[ImportoA] [numeric](19, 2) NULL,"
        sql = sql & vbCrLf & "[ImportoSottocontoA] [numeric](19, 2) NULL,"
        ' The last fixed column has no trailing comma, and every optional column below starts with
        ' ", ", so the column list stays valid for any combination of filters.
        sql = sql & vbCrLf & "[ImportoContoA] [numeric](19, 2) NULL"

        ' idSedeCompetenza is added when IsNt(C_Sede) or IsNt(C_Coord) is False; the nested Else
        ' adds it at most once, since a second definition of the same column would make the CREATE
        ' fail.
        If Not IsNt(C_Sede) Then
            sql = sql & vbCrLf & ", [idSedeCompetenza] [int] NULL"
        Else
            If Not IsNt(C_Coord) Then
                sql = sql & vbCrLf & ", [idSedeCompetenza] [int] NULL"
            End If
        End If

        ' Donor and IdStato are each added only when their filter variable passes the same IsNt
        ' test.
        If Not IsNt(C_Donor) Then
            sql = sql & vbCrLf & ", [Donor] [nvarchar](250)" & " null"
        End If


        If Not IsNt(C_Stato) Then
            sql = sql & vbCrLf & ", [IdStato] [int] NULL"
        End If

        If Not IsNt(Id_Area) Then

        End If


        sql = sql & vbCrLf & ")"

        EseguiSqlComm(sql)

        'Integro al bilancio le sezioni contrapposte
        'Le integro sempre , anche quando non devono essere visibili

        'Carico il recordset rrcd1 che punta alla tabella BilancioSezioniContra
        '--------------------------------------------------------------------------------------------------------
        'Carico il rrcd2 che punta alla riclassificazione GruppiCogeRiclCee
        'GruppiCogeRiclCee punta alla tabella gruppiconti ed e' utilizzata per l'inserimento manuale
        'del dettaglio bilancio, mentre il ricclasificatore effettivo ed ottimizzato e' la tabella BilancioSezioniContra

        'Stato Patrimoniale ATTIVO		
        'Stato Patrimoniale Passivo		
        'Oneri		
        'Proventi


        sql = " SELECT "
        ' Each section uses this same query and changes only the IDMacroContiCoge filter; here 3
        ' selects the section the code heads as attivo.
        sql = sql & vbCrLf & " TOP (100) PERCENT "
        sql = sql & vbCrLf & " OrdineBilancio.Ordine, "
        sql = sql & vbCrLf & " GruppiCogeRiclCee.IDMacro, "
        sql = sql & vbCrLf & " GruppiCogeRiclCee.IdCodice, "
        sql = sql & vbCrLf & " OrdineBilancio.Natura,"
        sql = sql & vbCrLf & " GruppiCogeRiclCee.conto, "
        sql = sql & vbCrLf & " GruppiCogeRiclCee.idGroup, "
        sql = sql & vbCrLf & " GruppiCogeRiclCee.IDMacroContiCoge"
        sql = sql & vbCrLf & " FROM         "
        sql = sql & vbCrLf & " GruppiCogeRiclCee "
        sql = sql & vbCrLf & " INNER JOIN OrdineBilancio ON GruppiCogeRiclCee.IDMacroContiCoge = OrdineBilancio.IDMacroContiCoge"
        ' Ordering by idGroup keeps records that share the first letter of IdGroup next to each
        ' other, which the group-change test in the loop depends on.
        sql = sql & vbCrLf & " where GruppiCogeRiclCee.IDMacroContiCoge = 3 "
        sql = sql & vbCrLf & " ORDER BY "
        sql = sql & vbCrLf & " GruppiCogeRiclCee.idGroup, "
        'SERVE PER TUTTI
        sql = sql & vbCrLf & " GruppiCogeRiclCee.IdCodice"

        'SATO PATRIMONIALE ATTIVO	----------------------------------------------------------	
errActivo:
        ' A failing Open jumps to errApertura, which shows the error and leaves the routine.
        On Error GoTo errApertura
        ' Only a failing Open goes to errApertura; right after it, Resume Next makes errors in the
        ' field writes and Updates skip silently so the loop carries on.
        rrcd2.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        On Error Resume Next
        If Not rrcd2.EOF Then
            ProgressBar1.Visible = True
            ' MoveLast makes sure RecordCount is filled before the step is computed; for example,
            ' a Maximum of 100 over 25 records gives a step of 4 per record.
            rrcd2.MoveLast()
            Passi = ProgressBar1.Maximum / rrcd2.RecordCount
            Passo_attuale = Passi
            ProgressBar1.Value = Passi
            rrcd2.MoveFirst()
            ' The Mem values start from the first record: MemIdGroup is the first letter of
            ' IdGroup, MemIdCodice the first letter of IdCodice, and MemConto the Conto that will
            ' label this group's total row.
            MemIdGroup = Strings.Left(rrcd2.Fields("IdGroup").Value, 1)
            MemIdGroupC = rrcd2.Fields("IdGroup").Value
            MemConto = rrcd2.Fields("Conto").Value
            MemIdCodice = Strings.Left(rrcd2.Fields("IdCodice").Value, 1)
        End If

        With rrcd1
            ' rrcd1 is opened on the whole table by name and is only used to append rows in this
            ' section.
            .Open("BilancioSezioniContra", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

            Do While Not rrcd2.EOF
                'Cambio Gruppo Padre, devo creare necessariamente un gruppo di chiusura di sezione 
                If MemIdGroup <> Strings.Left(rrcd2.Fields("IdGroup").Value, 1) Then
                    'se necessario creo il gruppo di chiusura di gruppo

                    .AddNew()
                    .Fields("IsoValuta").Value = "Euro"
                    .Fields("DataInizio").Value = DataInizio.Text
                    .Fields("DataFine").Value = DataFine.Text
                    .Fields("ordine").Value = 1
                    .Fields("IdMacro").Value = 1
                    ' The closing row gets IdGroup "AT" and idgruppid set to the IdCodice letter
                    ' plus "T", and SottocontoD becomes "Total " plus the Conto of the group's
                    ' first record; the amount is set to 0 and is not computed here.
                    .Fields("IdGroup").Value = MemIdGroup & "T"
                    .Fields("idareabil").Value = 0
                    .Fields("idprogettorendiconto").Value = 10000001
                    .Fields("IDMacroContiCogeD").Value = 3  'gruppo D
                    .Fields("idgruppid").Value = MemIdCodice & "T"
                    .Fields("Naturad").Value = "Patrimonio Attivo"
                    .Fields("ContoReportD").Value = ""
                    .Fields("MastroD").Value = MemConto
                    .Fields("ContoD").Value = MemConto
                    'scrivo
                    .Fields("SottocontoD").Value = "Total " & MemConto
                    .Fields("ImportoD").Value = 0
                    .Update()
                    'Esegue piu' del necessario ma va bene cosi'
                    MemIdGroup = Strings.Left(rrcd2.Fields("IdGroup").Value, 1)
                    MemIdCodice = Strings.Left(rrcd2.Fields("IdCodice").Value, 1)
                    MemIdGroupC = rrcd2.Fields("IdGroup").Value
                    MemConto = rrcd2.Fields("Conto").Value
                End If
                .AddNew()
                .Fields("IsoValuta").Value = "Euro"
                .Fields("DataInizio").Value = DataInizio.Text
                .Fields("DataFine").Value = DataFine.Text
                .Fields("ordine").Value = 1
                .Fields("IdMacro").Value = 1
                ' Each source record becomes one D-side detail row, with its Conto copied into
                ' MastroD, ContoD and SottocontoD.
                .Fields("IdGroup").Value = rrcd2.Fields("IdGroup").Value
                .Fields("idareabil").Value = 0
                .Fields("idprogettorendiconto").Value = 10000001
                .Fields("IDMacroContiCogeD").Value = rrcd2.Fields("IDMacroContiCoge").Value
                .Fields("idgruppid").Value = Trim$(rrcd2.Fields("IdCodice").Value)
                .Fields("Naturad").Value = rrcd2.Fields("Natura").Value
                .Fields("MastroD").Value = rrcd2.Fields("Conto").Value
                .Fields("ContoD").Value = rrcd2.Fields("Conto").Value
                .Fields("SottocontoD").Value = rrcd2.Fields("Conto").Value
                .Update()

                ' If the running total goes past Maximum it restarts at 0, so the value given to
                ' ProgressBar1 always stays within its range.
                Passo_attuale = Passo_attuale + Passi
                If Passo_attuale > ProgressBar1.Maximum Then
                    Passo_attuale = 0
                End If
                ProgressBar1.Value = Passo_attuale
                rrcd2.MoveNext()
            Loop 'Fine DO

            'Creo il gruppo Doppione ultimo record dell'ultimo gruppo anche se già chiuso prima uguale al primo 
            .AddNew()
            .Fields("IsoValuta").Value = "Euro"
            .Fields("DataInizio").Value = DataInizio.Text
            .Fields("DataFine").Value = DataFine.Text
            .Fields("ordine").Value = 1
            .Fields("IdMacro").Value = 1
            .Fields("IdGroup").Value = MemIdGroup & "T"
            .Fields("idareabil").Value = 0
            .Fields("idprogettorendiconto").Value = 10000001
            .Fields("IDMacroContiCogeD").Value = 3  'gruppo D
            .Fields("idgruppid").Value = MemIdCodice & "T"
            .Fields("Naturad").Value = "Patrimonio Attivo"
            .Fields("ContoReportD").Value = ""
            .Fields("MastroD").Value = MemConto
            .Fields("ContoD").Value = MemConto
            'scrivo
            .Fields("SottocontoD").Value = "Total " & MemConto
            .Update()
            .Close()

            ' Clearing the Mem values keeps the next section from comparing against this section's
            ' last group before it loads its own.
            MemIdCodice = ""
            MemIdGroup = ""
            MemIdGroupC = ""
        End With

        ' Called between sections, before rrcd2 is opened again on the next query.
        Close_rrcd()

        'SATO PATRIMONIALE PASSIVO	----------------------------------------------------------		

        sql = " SELECT "
        sql = sql & vbCrLf & " TOP (100) PERCENT "
        sql = sql & vbCrLf & " OrdineBilancio.Ordine, "
        sql = sql & vbCrLf & " GruppiCogeRiclCee.IDMacro, "
        sql = sql & vbCrLf & " GruppiCogeRiclCee.IdCodice, "
        sql = sql & vbCrLf & " OrdineBilancio.Natura,"
        sql = sql & vbCrLf & " GruppiCogeRiclCee.conto, "
        sql = sql & vbCrLf & " GruppiCogeRiclCee.idGroup, "
        sql = sql & vbCrLf & " GruppiCogeRiclCee.IDMacroContiCoge"
        sql = sql & vbCrLf & " FROM         "
        sql = sql & vbCrLf & " GruppiCogeRiclCee "
        sql = sql & vbCrLf & " INNER JOIN OrdineBilancio ON GruppiCogeRiclCee.IDMacroContiCoge = OrdineBilancio.IDMacroContiCoge"
        ' Filter 2 selects the section headed passivo. Its rows are matched against the attivo
        ' rows already in the table, so this section must come after the attivo one.
        sql = sql & vbCrLf & " where GruppiCogeRiclCee.IDMacroContiCoge = 2 "
        sql = sql & vbCrLf & " ORDER BY "
        sql = sql & vbCrLf & " OrdineBilancio.Ordine, "
        sql = sql & vbCrLf & " GruppiCogeRiclCee.IDMacroContiCoge, "
        sql = sql & vbCrLf & " GruppiCogeRiclCee.IDMacro, "
        'SERVE PER TUTTI 
        sql = sql & vbCrLf & " GruppiCogeRiclCee.idGroup, "
        sql = sql & vbCrLf & " GruppiCogeRiclCee.IdCodice"

errPasivo:
        On Error GoTo errApertura
        ' Same error handling as the attivo Open: a failing Open shows the message and leaves the
        ' routine.
        rrcd2.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        On Error Resume Next
        If Not rrcd2.EOF Then
            ProgressBar1.Visible = True
            rrcd2.MoveLast()
            Passi = ProgressBar1.Maximum / rrcd2.RecordCount
            Passo_attuale = Passi
            ProgressBar1.Value = Passi
            rrcd2.MoveFirst()
            MemIdGroup = Strings.Left(rrcd2.Fields("IdGroup").Value, 1)
            MemIdCodice = Strings.Left(rrcd2.Fields("IdCodice").Value, 1)
            MemConto = rrcd2.Fields("Conto").Value
            MemIdGroupC = rrcd2.Fields("IdGroup").Value

        End If

        With rrcd1

            ' rrcd1 is no longer opened on the whole table here; inside the loop it is reopened
            ' with a lookup query each time, so every passivo record either fills an existing row
            ' or adds one.
            Do While Not rrcd2.EOF
                'Cambio Gruppo Padre, devo creare necessariamente un gruppo di chiusura di sezione 
                If MemIdGroup <> Strings.Left(rrcd2.Fields("IdGroup").Value, 1) Then
                    'se necessario creo il gruppo di chiusura di gruppo

                    sql = "select * from BilancioSezioniContra where idgroup like '" & Replace(MemIdGroup, "'", "''") & "T%'  and idgruppia is null  order by  IdgruppiD, id"
                    .Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                    ' On EOF, a new row is started with only the D-side markers set; otherwise the
                    ' first matching row stays current and the assignments below update it in
                    ' place.
                    If .EOF Then
                        .AddNew()
                        .Fields("IsoValuta").Value = "Euro"
                        .Fields("DataInizio").Value = DataInizio.Text
                        .Fields("DataFine").Value = DataFine.Text
                        .Fields("ordine").Value = 1
                        .Fields("IdMacro").Value = 1
                        .Fields("Naturaa").Value = "Patrimonio Passivo"
                        .Fields("Naturad").Value = "Patrimonio Attivo"
                        .Fields("idareabil").Value = 0
                        .Fields("idprogettorendiconto").Value = 10000001
                        .Fields("IdGroup").Value = MemIdGroup & "T"
                        .Fields("IDMacroContiCogeD").Value = 3 'gruppo D
                    Else

                    End If
                    ' These A-side assignments apply to whichever row is current, new or matched,
                    ' and turn it into the total for the passivo group that just ended.
                    .Fields("IDMacroContiCogeA").Value = rrcd2.Fields("IDMacroContiCoge").Value
                    .Fields("idgruppia").Value = MemIdCodice & "T"
                    .Fields("Naturaa").Value = "Patrimonio Passivo"
                    .Fields("contoreporta").Value = ""
                    .Fields("Mastroa").Value = MemConto
                    .Fields("Contoa").Value = MemConto
                    'scrivo
                    .Fields("Sottocontoa").Value = "Total " & MemConto
                    .Fields("ImportoA").Value = 0
                    .Update()
                    ' rrcd1 has to be closed before the next Open in the loop can reuse it.
                    .Close()
                    MemIdCodice = Strings.Left(rrcd2.Fields("IdCodice").Value, 1)
                    'Esegue piu' del necessario ma va bene cosi'
                    MemIdGroup = Strings.Left(rrcd2.Fields("IdGroup").Value, 1)
                    MemIdGroupC = rrcd2.Fields("IdGroup").Value
                    MemConto = rrcd2.Fields("Conto").Value

                End If

                ' LIKE with no wildcard matches the exact IdGroup. For example, if attivo wrote
                ' three "A1" rows and passivo has two "A1" records, these fill the first two by
                ' id, and a third passivo "A1" record would get a new row.
                sql = "select * from BilancioSezioniContra where idgroup like '" & Replace(CStr(rrcd2.Fields("IdGroup").Value), "'", "''") & "'  and idgruppia is null order by id"
                .Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                If .EOF Then
                    .AddNew()
                    .Fields("IDMacroContiCogeD").Value = 3 'gruppo D Sinottico  di gruppo
                    .Fields("IsoValuta").Value = "Euro"
                    .Fields("DataInizio").Value = DataInizio.Text
                    .Fields("DataFine").Value = DataFine.Text
                    .Fields("ordine").Value = 1
                    .Fields("IdMacro").Value = 1
                    .Fields("idareabil").Value = 0
                    .Fields("idprogettorendiconto").Value = 10000001
                    .Fields("IdGroup").Value = rrcd2.Fields("IdGroup").Value
                    .Fields("IDMacroContiCogeD").Value = 3 'gruppo D
                    .Fields("Naturaa").Value = "Patrimonio Passivo"
                    .Fields("Naturad").Value = "Patrimonio Attivo"
                End If
                ' The passivo detail goes into the A columns of the matched or new row, with its
                ' Conto copied into contoreporta, Mastroa, Contoa and Sottocontoa.
                .Fields("IDMacroContiCogeA").Value = rrcd2.Fields("IDMacroContiCoge").Value
                .Fields("idgruppia").Value = Trim$(rrcd2.Fields("IdCodice").Value)
                .Fields("Naturaa").Value = rrcd2.Fields("Natura").Value 'gruppo a Sinottico
                .Fields("contoreporta").Value = rrcd2.Fields("Conto").Value
                .Fields("Mastroa").Value = rrcd2.Fields("Conto").Value
                .Fields("Contoa").Value = rrcd2.Fields("Conto").Value
                .Fields("Sottocontoa").Value = rrcd2.Fields("Conto").Value
                .Update()
                .Close()
                Passo_attuale = Passo_attuale + Passi
                If Passo_attuale > ProgressBar1.Maximum Then
                    Passo_attuale = 0
                End If
                ProgressBar1.Value = Passo_attuale
                rrcd2.MoveNext()
            Loop

            'Creo il gruppo Doppione ultimo record dell'ultimo gruppo
            sql = "select * from BilancioSezioniContra where idgroup like '" & Replace(MemIdGroup, "'", "''") & "T%'  and idgruppia is null  order by  IdgruppiD, id"
            .Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If .EOF Then
                .AddNew()
                .Fields("IsoValuta").Value = "Euro"
                .Fields("DataInizio").Value = DataInizio.Text
                .Fields("DataFine").Value = DataFine.Text
                .Fields("ordine").Value = 1
                .Fields("IdMacro").Value = 1
                .Fields("Naturad").Value = "Patrimonio Attivo"
                .Fields("idareabil").Value = 0
                .Fields("idprogettorendiconto").Value = 10000001
                ' A new row here takes MemIdGroupC, the full IdGroup of the record that opened the
                ' last group, instead of the letter plus "T".
                .Fields("IdGroup").Value = MemIdGroupC
                .Fields("IDMacroContiCogeD").Value = 3 'gruppo D
                .Fields("idgruppid").Value = MemIdCodice & "T"
            Else

            End If
            .Fields("Naturaa").Value = "Patrimonio Passivo"
            ' The constant 2 repeats this section's filter, because rrcd2 is at EOF after the loop
            ' and its fields can no longer be read.
            .Fields("IDMacroContiCogeA").Value = 2
            .Fields("idgruppia").Value = MemIdCodice & "T"
            .Fields("contoreporta").Value = ""
            .Fields("Mastroa").Value = MemConto
            .Fields("Contoa").Value = MemConto
            'scrivo
            .Fields("Sottocontoa").Value = "Total " & MemConto
            .Update()

            .Close()
            MemIdCodice = ""
            MemIdGroup = ""
            MemIdGroupC = ""
        End With
        Close_rrcd()

        'ANALISI A CHIUSURA CON RICLASSIFICAZIONE PER NATURA A DESTINAZIONE  ----------------------------------------------------------
        sql = " SELECT "
        sql = sql & vbCrLf & " TOP (100) PERCENT "
        sql = sql & vbCrLf & " OrdineBilancio.Ordine, "
        sql = sql & vbCrLf & " GruppiCogeRiclCee.IDMacro, "
        sql = sql & vbCrLf & " GruppiCogeRiclCee.IdCodice, "
        sql = sql & vbCrLf & " OrdineBilancio.Natura,"
        sql = sql & vbCrLf & " GruppiCogeRiclCee.conto, "
        sql = sql & vbCrLf & " GruppiCogeRiclCee.idGroup, "
        sql = sql & vbCrLf & " GruppiCogeRiclCee.IDMacroContiCoge"
        sql = sql & vbCrLf & " FROM         "
        sql = sql & vbCrLf & " GruppiCogeRiclCee "
        sql = sql & vbCrLf & " INNER JOIN OrdineBilancio ON GruppiCogeRiclCee.IDMacroContiCoge = OrdineBilancio.IDMacroContiCoge"
        ' Filter 4 selects the section headed oneri; like attivo, these records are only appended
        ' on the D side.
        sql = sql & vbCrLf & " where GruppiCogeRiclCee.IDMacroContiCoge = 4 "
        sql = sql & vbCrLf & " ORDER BY "
        sql = sql & vbCrLf & " OrdineBilancio.Ordine, "
        sql = sql & vbCrLf & " GruppiCogeRiclCee.IDMacroContiCoge, "
        sql = sql & vbCrLf & " GruppiCogeRiclCee.IDMacro, "
        'SERVE PER TUTTI  
        sql = sql & vbCrLf & " GruppiCogeRiclCee.idGroup, "
        sql = sql & vbCrLf & " GruppiCogeRiclCee.IdCodice"

        'ONERI	----------------------------------------------------------		
errOneri:
        On Error GoTo errApertura
        rrcd2.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        On Error Resume Next
        If Not rrcd2.EOF Then
            ProgressBar1.Visible = True
            rrcd2.MoveLast()
            Passi = ProgressBar1.Maximum / rrcd2.RecordCount
            Passo_attuale = Passi
            ProgressBar1.Value = Passi
            rrcd2.MoveFirst()
            MemIdGroup = Strings.Left(rrcd2.Fields("IdGroup").Value, 1)
            MemIdCodice = Strings.Left(rrcd2.Fields("IdCodice").Value, 1)
            MemIdGroupC = rrcd2.Fields("IdGroup").Value
            MemConto = rrcd2.Fields("Conto").Value

        End If

        With rrcd1
            ' Reopened on the whole table, because the passivo section closed rrcd1 after its last
            ' lookup.
            .Open("BilancioSezioniContra", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

            Do While Not rrcd2.EOF
                'Cambio Gruppo Padre, devo creare necessariamente un gruppo di chiusura di sezione 
                If MemIdGroup <> Strings.Left(rrcd2.Fields("IdGroup").Value, 1) Then
                    'se necessario creo il gruppo di chiusura di gruppo

                    .AddNew()
                    .Fields("IsoValuta").Value = "Euro"
                    .Fields("DataInizio").Value = DataInizio.Text
                    .Fields("DataFine").Value = DataFine.Text
                    ' Oneri rows get ordine 2, IdMacro 2 and idareabil 5, while the patrimonial
                    ' rows get 1, 1 and 0; the proventi lookups filter on IdMacro = 2, so they
                    ' only ever match rows from this section.
                    .Fields("ordine").Value = 2
                    .Fields("IdMacro").Value = 2
                    .Fields("idareabil").Value = 5
                    .Fields("idprogettorendiconto").Value = 10000001
                    .Fields("IdGroup").Value = MemIdGroup & "T"
                    .Fields("IDMacroContiCogeD").Value = 4  'gruppo D
                    .Fields("idgruppid").Value = MemIdCodice & "T"
                    .Fields("Naturad").Value = "Oneri"
                    .Fields("ContoReportD").Value = ""
                    .Fields("MastroD").Value = MemConto
                    .Fields("ContoD").Value = MemConto
                    'scrivo
                    .Fields("SottocontoD").Value = "Total " & MemConto
                    .Fields("ImportoD").Value = 0
                    .Update()
                    'Esegue piu' del necessario ma va bene cosi'
                    MemIdGroup = Strings.Left(rrcd2.Fields("IdGroup").Value, 1)
                    MemIdCodice = Strings.Left(rrcd2.Fields("IdCodice").Value, 1)
                    MemConto = rrcd2.Fields("Conto").Value
                    MemIdGroupC = rrcd2.Fields("IdGroup").Value
                End If

                .AddNew()
                .Fields("IsoValuta").Value = "Euro"
                .Fields("DataInizio").Value = DataInizio.Text
                .Fields("DataFine").Value = DataFine.Text
                .Fields("ordine").Value = 2
                .Fields("IdMacro").Value = 2
                .Fields("idareabil").Value = 5
                .Fields("idprogettorendiconto").Value = 10000001
                .Fields("IdGroup").Value = rrcd2.Fields("IdGroup").Value
                .Fields("IDMacroContiCogeD").Value = rrcd2.Fields("IDMacroContiCoge").Value
                .Fields("idgruppid").Value = Trim$(rrcd2.Fields("IdCodice").Value)
                .Fields("Naturad").Value = rrcd2.Fields("Natura").Value
                .Fields("MastroD").Value = rrcd2.Fields("Conto").Value
                .Fields("ContoD").Value = rrcd2.Fields("Conto").Value
                .Fields("SottocontoD").Value = rrcd2.Fields("Conto").Value
                .Update()
                Passo_attuale = Passo_attuale + Passi
                If Passo_attuale > ProgressBar1.Maximum Then
                    Passo_attuale = 0
                End If
                ProgressBar1.Value = Passo_attuale
                rrcd2.MoveNext()
            Loop
            .Update()
            .Close()
        End With
        Close_rrcd()

        'PROVENTI----------------------------------------------------------		
        sql = " SELECT "
        sql = sql & vbCrLf & " TOP (100) PERCENT "
        sql = sql & vbCrLf & " OrdineBilancio.Ordine, "
        sql = sql & vbCrLf & " GruppiCogeRiclCee.IDMacro, "
        sql = sql & vbCrLf & " GruppiCogeRiclCee.IdCodice, "
        sql = sql & vbCrLf & " OrdineBilancio.Natura,"
        sql = sql & vbCrLf & " GruppiCogeRiclCee.conto, "
        sql = sql & vbCrLf & " GruppiCogeRiclCee.idGroup, "
        sql = sql & vbCrLf & " GruppiCogeRiclCee.IDMacroContiCoge"
        sql = sql & vbCrLf & " FROM         "
        sql = sql & vbCrLf & " GruppiCogeRiclCee "
        sql = sql & vbCrLf & " INNER JOIN OrdineBilancio ON GruppiCogeRiclCee.IDMacroContiCoge = OrdineBilancio.IDMacroContiCoge"
        ' Filter 1 selects the section headed proventi, whose records fill the A side of the oneri
        ' rows.
        sql = sql & vbCrLf & " where GruppiCogeRiclCee.IDMacroContiCoge = 1 "
        sql = sql & vbCrLf & " ORDER BY "
        sql = sql & vbCrLf & " OrdineBilancio.Ordine, "
        sql = sql & vbCrLf & " GruppiCogeRiclCee.IDMacroContiCoge, "
        sql = sql & vbCrLf & " GruppiCogeRiclCee.IDMacro, "
        'SERVE PER TUTTI
        sql = sql & vbCrLf & " GruppiCogeRiclCee.idGroup, "
        sql = sql & vbCrLf & " GruppiCogeRiclCee.IdCodice"

errProventi:
        On Error GoTo errApertura
        rrcd2.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        On Error Resume Next
        If Not rrcd2.EOF Then
            ProgressBar1.Visible = True
            rrcd2.MoveLast()
            Passi = ProgressBar1.Maximum / rrcd2.RecordCount
            Passo_attuale = Passi
            ProgressBar1.Value = Passi
            rrcd2.MoveFirst()
            MemIdGroup = Strings.Left(rrcd2.Fields("IdGroup").Value, 1)
            MemIdCodice = Strings.Left(rrcd2.Fields("IdCodice").Value, 1)
            MemIdGroupC = rrcd2.Fields("IdGroup").Value
            MemConto = rrcd2.Fields("Conto").Value
        End If

        With rrcd1

            Do While Not rrcd2.EOF
                'Cambio Gruppo Padre, devo creare necessariamente un gruppo di chiusura di sezione 
                'Il gruppo AB2T non e' bene memorizzato 
                If MemIdGroup <> Strings.Left(rrcd2.Fields("IdGroup").Value, 1) Then
                    'se necessario creo il gruppo di chiusura di gruppo

                    sql = "select * from BilancioSezioniContra where idgruppid like 'B'  and IdMacro = 2 and idgruppia is null  order by  IdgruppiD, id"
                    .Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                    If .EOF Then
                        .AddNew()
                        .Fields("IsoValuta").Value = "Euro"
                        .Fields("DataInizio").Value = DataInizio.Text
                        .Fields("DataFine").Value = DataFine.Text
                        .Fields("ordine").Value = 2
                        .Fields("IdMacro").Value = 2
                        .Fields("idareabil").Value = 5
                        .Fields("idprogettorendiconto").Value = 10000001
                        .Fields("IdGroup").Value = rrcd2.Fields("IdGroup").Value
                        .Fields("IDMacroContiCogeD").Value = 4 'gruppo B
                        ' A new closing row always gets idgruppid "BT" here, whatever letter the
                        ' group that just ended had.
                        .Fields("idgruppid").Value = "BT"
                    Else

                    End If

                    .Fields("IDMacroContiCogeA").Value = rrcd2.Fields("IDMacroContiCoge").Value
                    .Fields("idgruppia").Value = MemIdCodice & "T"
                    .Fields("Naturaa").Value = "Incomes "
                    .Fields("contoreporta").Value = ""
                    .Fields("Mastroa").Value = MemConto
                    .Fields("Contoa").Value = MemConto
                    'scrivo
                    .Fields("Sottocontoa").Value = "Total " & MemConto
                    .Fields("ImportoA").Value = 0
                    .Update()
                    .Close()
                    MemIdGroup = Strings.Left(rrcd2.Fields("IdGroup").Value, 1)
                    MemIdCodice = Strings.Left(rrcd2.Fields("IdCodice").Value, 1)
                    MemIdGroupC = rrcd2.Fields("IdGroup").Value
                    MemConto = rrcd2.Fields("Conto").Value
                End If

                ' This takes the first free oneri row whose idgruppid starts with B, sorted by
                ' idgruppid and then id, so pairing follows that order rather than the proventi
                ' group. For example, with B1, B2 and BT free, the first proventi record lands on
                ' B1; oneri rows with other prefixes never receive a proventi entry.
                sql = "select * from BilancioSezioniContra where idgruppid like 'B%'  and IdMacro = 2 and idgruppia is null order by idgruppid, id"
                .Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                If .EOF Then
                    .AddNew()
                    .Fields("IDMacroContiCogeD").Value = 4 'gruppo B Sinottico  di gruppo
                    ' When no B row is free, a new one is started with idgruppid "B" and IdGroup
                    ' set to MemIdGroupC.
                    .Fields("idgruppid").Value = "B"
                    .Fields("IsoValuta").Value = "Euro"
                    .Fields("DataInizio").Value = DataInizio.Text
                    .Fields("DataFine").Value = DataFine.Text
                    .Fields("IdMacro").Value = 2
                    .Fields("ordine").Value = 2
                    .Fields("IdGroup").Value = MemIdGroupC

                End If
                ' idareabil is reset to 0 on every row touched here, including matched oneri rows
                ' that had 5; the update after the sections sets it back by IDMacroContiCogeD.
                .Fields("idareabil").Value = 0
                .Fields("idprogettorendiconto").Value = 10000001
                .Fields("IDMacroContiCogeA").Value = rrcd2.Fields("IDMacroContiCoge").Value
                .Fields("idgruppia").Value = Trim$(rrcd2.Fields("IdCodice").Value)
                .Fields("Naturaa").Value = rrcd2.Fields("Natura").Value 'gruppo a Sinottico

                .Fields("contoreporta").Value = rrcd2.Fields("Conto").Value
                .Fields("Mastroa").Value = rrcd2.Fields("Conto").Value
                .Fields("Contoa").Value = rrcd2.Fields("Conto").Value
                .Fields("Sottocontoa").Value = rrcd2.Fields("Conto").Value
                .Update()
                .Close()
                Passo_attuale = Passo_attuale + Passi
                If Passo_attuale > ProgressBar1.Maximum Then
                    Passo_attuale = 0
                End If
                ProgressBar1.Value = Passo_attuale
                rrcd2.MoveNext()
            Loop

            'Creo il gruppo Doppione ultimo record dell'ultimo gruppo
            sql = "select * from BilancioSezioniContra where idgruppid like 'BT'  and IdMacro = 2 and idgruppia is null  order by  IdgruppiD, id"
            .Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If .EOF Then
                .AddNew()
                .Fields("IsoValuta").Value = "Euro"
                .Fields("DataInizio").Value = DataInizio.Text
                .Fields("DataFine").Value = DataFine.Text
                .Fields("ordine").Value = 2
                .Fields("IdMacro").Value = 2
                .Fields("idareabil").Value = 5
                .Fields("idprogettorendiconto").Value = 10000001
                .Fields("IDMacroContiCogeD").Value = 4 'GRUPPO B
                .Fields("idgruppid").Value = "BT"
            Else

            End If

            ' The constant 1 repeats this section's filter, because rrcd2 is at EOF and cannot be
            ' read.
            .Fields("IDMacroContiCogeA").Value = 1
            .Fields("idgruppia").Value = MemIdCodice & "T"
            .Fields("Naturaa").Value = "Incomes "
            .Fields("contoreporta").Value = ""
            .Fields("Mastroa").Value = MemConto
            .Fields("Contoa").Value = MemConto
            'scrivo
            .Fields("Sottocontoa").Value = "Total " & MemConto
            .Fields("ImportoA").Value = 0
            .Update()
            .Close()

            .Update()
            .Close()
        End With
        Close_rrcd()
        ' The order of the two updates matters: first every row with IDMacroContiCogeD = 4 gets 5,
        ' then rows whose IdGruppiD starts with C, D or E get 4. For example, "C2" ends at 4 and
        ' "B1" stays at 5; running them in reverse would leave every such row at 5.
        sql = "update BilancioSezioniContra set idareabil = 5"
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & " IDMacroContiCogeD = 4"
        EseguiSqlComm(sql)

        sql = "update BilancioSezioniContra set IdAreaBil = 4"
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & " IDMacroContiCogeD = 4"
        sql = sql & vbCrLf & " and "
        sql = sql & vbCrLf & " (IdGruppiD  like 'C%' or IdGruppiD  like 'D%' or IdGruppiD  like 'E%')"

        ' An error in the final update jumps to errupdate, whose Resume Next continues at the Exit
        ' Sub just after it.
        On Error GoTo errupdate

        EseguiSqlComm(sql)


        Exit Sub
errApertura:
        ' The error is only shown and the routine ends, so the table keeps whatever sections were
        ' already written before the failing Open.
        MsgBox(Err.Description)
        Exit Sub
errupdate:

        Resume Next

    End Sub

End Class
