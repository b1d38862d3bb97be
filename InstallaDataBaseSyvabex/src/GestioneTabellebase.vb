' Seeds fixed lookup tables through ADO so that each expected id exists and carries its standard
' text. Every Sub runs the same loop: set the counter i to 1, open a recordset for that id on the
' connection cn, add a row if none is found, write the text chosen by a Select Case on i, then
' Update and Close before moving to the next id. The recordset rrcd11 and the counter i are module
' fields shared by all five Subs, so the Subs must run one after another; calling one from inside
' another's loop would reset i and reopen the recordset that loop is still using. Rows already
' found by id get their text overwritten on every run.
Imports InstallaDataBaseSyvabex.ModuliUniversali
Module GestioneTabelleBase
    ''' <summary>
    ''' One recordset is reused for every query in this module. Each iteration closes it right after
    ''' Update, because ADO raises an error when Open is called on a recordset that is already open.
    ''' </summary>
    Dim rrcd11 As New ADODB.Recordset
    ''' <summary>
    ''' Private counter. Inside this module it takes precedence over the public i declared in
    ''' variabili, so these loops never change that one.
    ''' </summary>
    Dim i As Integer
    ''' <summary>
    ''' Covers ids 1 to 9. A missing row is created, and the tipoanagrafe label is rewritten whether
    ''' the row is new or not. Other columns of an existing row are left as they are.
    ''' </summary>
    Sub AggiornaTabellaTipoAnagrafica()
        i = 1
        Do
            With rrcd11
                ' i is an Integer concatenated straight into the SQL, so no quoting is needed. A
                ' keyset cursor with pessimistic locking is used because AddNew and Update need an
                ' updatable cursor. If several rows share the id, only the first one is edited.
                .Open("select * from tipoanagrafica where Idtipoanagrafica = " & i, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                ' A new row is given Idtipoanagrafica = i, so its id comes from i, not from the
                ' table.
                If .EOF Then
                    .AddNew()
                    .Fields("Idtipoanagrafica").Value = i
                End If
                ' The id picks the label. For example, i = 4 writes "Impiegato" into row 4.
                Select Case i
                    Case 1
                        .Fields("tipoanagrafe").Value = "Cliente"
                    Case 2
                        .Fields("tipoanagrafe").Value = "Fornitore"
                    Case 3
                        .Fields("tipoanagrafe").Value = "Consulente"
                    Case 4
                        .Fields("tipoanagrafe").Value = "Impiegato"
                    Case 5
                        .Fields("tipoanagrafe").Value = "Co.Co.Co e assimilati"
                    Case 6
                        .Fields("tipoanagrafe").Value = "Trasportatore"
                    Case 7
                        .Fields("tipoanagrafe").Value = "Lavoro Interinale"
                    Case 8
                        .Fields("tipoanagrafe").Value = "Operaio"
                    Case 9
                        .Fields("tipoanagrafe").Value = "Apprendista"
                End Select
                ' Update saves either the newly added row or the changed label of the existing
                ' one. Close must follow before the next Open.
                .Update()
                .Close()
            End With
            ' Do ... Loop While tests at the bottom, so the body runs for i = 1 through 9: nine
            ' passes in all.
            i = i + 1
        Loop While i <= 9

    End Sub
    ''' <summary>
    ''' Covers ids 1 to 7 in TabellaContiUtiliFatture and writes Description only.
    ''' </summary>
    Sub AggiornaTabellaContiUtiliFatture()
        i = 1
        Do
            With rrcd11
                .Open("select * from TabellaContiUtiliFatture where id = " & i, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                ' Unlike the tipoanagrafica loop, a new row gets no id here. A later run finds it
                ' under id i only if the table itself assigns that id.
                If .EOF Then .AddNew()
                Select Case i
                    Case 1
                        .Fields("Description").Value = "Conto Vendite"
                    Case 2
                        .Fields("Description").Value = "Conto Fattura Spese"
                    Case 3
                        .Fields("Description").Value = "Conto Interessi di Mora Clienti"
                    Case 4
                        .Fields("Description").Value = "Conto Spese Spedizione"
                    Case 5
                        .Fields("Description").Value = "Conto Iva Vendite"
                    Case 6
                        .Fields("Description").Value = "Conto Ritenute Collaborazioni"
                    Case 7
                        .Fields("Description").Value = "Conto Rivalsa INPS"
                End Select
                .Update()
                .Close()
            End With
            i = i + 1
        Loop While i <= 7

    End Sub
    ''' <summary>
    ''' Covers ids 1 to 22 in TabellaContiUtiliTransfersHq, using the same add-or-overwrite pattern
    ''' on Description.
    ''' </summary>
    Sub AggiornaTabellaContiUtiliTransfersHq()
        i = 1
        Do
            With rrcd11
                .Open("select * from TabellaContiUtiliTransfersHq where id = " & i, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                If .EOF Then .AddNew()
                Select Case i
                    Case 1
                        .Fields("Description").Value = "Trasferimento Fondi ai progetti"
                    Case 2
                        .Fields("Description").Value = "Trasferimento Fondi ricevuti sui progetti"
                    Case 3
                        .Fields("Description").Value = "Crediti per rendiconti presentati Quote Donor"
                    Case 4
                        .Fields("Description").Value = "Proventi per Apporto Donor"
                    Case 5
                        .Fields("Description").Value = "Crediti per rendiconti presentati Progetti chiusi"
                    Case 6
                        .Fields("Description").Value = "Cassa sede acquisto valuta"
                    Case 7
                        .Fields("Description").Value = "Banca sede acquisto valuta"
                    Case 8
                        .Fields("Description").Value = "Crediti per rendiconti presentati Quote ONG"
                    Case 9
                        .Fields("Description").Value = "Crediti per rendiconti presentati Quote di Terzi"
                    Case 10
                        .Fields("Description").Value = "Cassa Loco"
                    Case 11
                        .Fields("Description").Value = "Banca Loco"
                    Case 12
                        .Fields("Description").Value = "Proventi per apporto ONG"
                    Case 13
                        .Fields("Description").Value = "Proventi per apporto Altri Partners"
                    Case 14
                        .Fields("Description").Value = "Trasferimento Fondi ricevuti Es. Precedenti"
                    Case 15
                        .Fields("Description").Value = "Proventi per apporto Altri Partners Pr. Chiusi"
                    Case 16
                        .Fields("Description").Value = "Proventi per apporto Donor Pr. Chiusi"
                    Case 17
                        .Fields("Description").Value = "Proventi per apporto ONG Pr. Chiusi"
                    Case 18
                        .Fields("Description").Value = "Proventi per progetti realizzati"
                    Case 19
                        .Fields("Description").Value = "Proventi per progetti realizzati e chiusi"
                    Case 20
                        .Fields("Description").Value = "Recupero spese dai progetti"
                    Case 21
                        .Fields("Description").Value = "Finanziamenti ricevuti dal Donor"
                    Case 22
                        .Fields("Description").Value = "Anticipazioni ai progetti"
                End Select
                .Update()
                .Close()
            End With
            i = i + 1
        Loop While i <= 22

    End Sub

    ''' <summary>
    ''' Covers ids 1 to 31 in TabellaContiUtili, using the same pattern.
    ''' </summary>
    Sub AggiornaTabellaContiUtili()

        i = 1
        Do
            With rrcd11
                .Open("select * from TabellaContiUtili where id = " & i, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                If .EOF Then .AddNew()
                ' Provisional text that the Select below replaces. Cases 1 to 31 all exist, so
                ' every row is written with its real description before Update.
                .Fields("Description").Value = "ZZZZZZZZZZZZZZZZZZ"
                Select Case i
                    Case 1
                        .Fields("Description").Value = "Apertura Conti patriminiali"
                    Case 2
                        .Fields("Description").Value = "Chiusura Conti Economici"
                    Case 3
                        .Fields("Description").Value = "Utile Esercizio (Conto Economico)"
                    Case 4
                        .Fields("Description").Value = "Utile Esercizio (Conto Patrimoniale)"
                    Case 5
                        .Fields("Description").Value = "Chiusura Conti Patrimoniali"
                    Case 6
                        .Fields("Description").Value = "Apertura Magazzino (Conto Economico)"
                    Case 7
                        .Fields("Description").Value = "Magazzino (Patrimoniale)"
                    Case 8
                        .Fields("Description").Value = "Clienti"
                    Case 9
                        .Fields("Description").Value = "Fornitori"
                    Case 10
                        .Fields("Description").Value = "Personale"
                    Case 11
                        .Fields("Description").Value = "Collaboratori"
                    Case 12
                        .Fields("Description").Value = "Conto Libero"
                    Case 13
                        .Fields("Description").Value = "Cassa"
                    Case 14
                        .Fields("Description").Value = "Banca"
                    Case 15
                        .Fields("Description").Value = "Banche passive"
                    Case 16
                        .Fields("Description").Value = "Conto transitorio"
                    Case 17
                        .Fields("Description").Value = "Arrotondamento"
                    Case 18
                        .Fields("Description").Value = "Differenza Cambio Attiva"
                    Case 19
                        .Fields("Description").Value = "Differenza Cambio Passiva"
                    Case 20
                        .Fields("Description").Value = "Chiusura Magazzino (Conto Economico)"
                    Case 21
                        .Fields("Description").Value = "Interessi Passivi Mutui"
                    Case 22
                        .Fields("Description").Value = "Spese c / Corrente"
                    Case 23
                        .Fields("Description").Value = "Spese Incasso"
                    Case 24
                        .Fields("Description").Value = "Spese Insolute"
                    Case 25
                        .Fields("Description").Value = "Interessi Passivi C/C"
                    Case 26
                        .Fields("Description").Value = "Fondo Rischi perdite su Cambi"
                    Case 27
                        .Fields("Description").Value = "Crediti per Diff.Cambio attive"
                    Case 28
                        .Fields("Description").Value = "Sopravvenienze per Diff.cambi Passive"
                    Case 29
                        .Fields("Description").Value = "Sopravvenienze per Diff.cambi Attive"
                    Case 30
                        .Fields("Description").Value = "Debiti V/erario Ritenute Fiscali"
                    Case 31
                        .Fields("Description").Value = "Donazioni Ricevute C/Economico"
                End Select
                .Update()
                .Close()
            End With
            i = i + 1
        Loop While i <= 31

    End Sub
    ''' <summary>
    ''' Covers ids 1 to 10 in datiGenerali. Contatore is set only when a row is created, so an
    ''' existing row keeps its counter while its Descrizione is rewritten.
    ''' </summary>
    Sub AggiornaDatiGenerali()
        i = 1
        Do
            With rrcd11
                .Open("select * from datiGenerali where id = " & i, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                If .EOF Then
                    .AddNew()
                    ' A new row starts with Contatore 0. Id 7 is the exception and starts at -1.
                    ' For example, when row 7 is missing, it is added with Contatore -1, and its
                    ' Descrizione is then written twice with the same text.
                    .Fields("Contatore").Value = 0
                    Select Case i
                        Case 7
                            .Fields("Descrizione").Value = "Inserimento Automatico Scadenziari"
                            .Fields("Contatore").Value = -1
                    End Select
                End If
                ' This block runs for both new and existing rows. It is what refreshes the
                ' descriptions on every run.
                Select Case i
                    Case 1
                        .Fields("Descrizione").Value = "Data Inizio elaborazione"
                    Case 2
                        .Fields("Descrizione").Value = "Modalità versamento Modello Unificato Imposte"
                    Case 3
                        .Fields("Descrizione").Value = "Conto Iva a debito"
                    Case 4
                        .Fields("Descrizione").Value = "Conto Iva a credito"
                    Case 5
                        .Fields("Descrizione").Value = "Data Consuntivo Portafoglio SBF"
                    Case 6
                        .Fields("Descrizione").Value = "Mastro Conto Sottoconto"
                    Case 7
                        .Fields("Descrizione").Value = "Inserimento Automatico Scadenziari"
                    Case 8
                        .Fields("Descrizione").Value = "Gestione Note di Debito"
                    Case 9
                        .Fields("Descrizione").Value = "Gestione Previsionali"
                    Case 10
                        .Fields("Descrizione").Value = "Riapertura Oneri progetto"
                End Select


                .Update()
                .Close()
            End With
            i = i + 1
        Loop While i <= 10

    End Sub

End Module
