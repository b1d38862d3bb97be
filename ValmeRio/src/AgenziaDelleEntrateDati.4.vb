' Fills the F24_Codici lookup table with a fixed catalogue of payment codes, one row per code with
' its description, the kind of identifier it expects, a reference-period layout and a one-letter
' section. CaricaF24_Codici builds the whole catalogue as a single INSERT statement in the
' module-level sql string and sends it once through cn. On any runtime error it hands the built
' text to SalvaInTxtComando and then returns. It depends on state shared across the
' AgenziaDelleEntrateDati module. Because sql is overwritten at the start, it must not run while
' another routine still needs that string, and cn has to be open beforehand.
Imports VB = Microsoft.VisualBasic
Imports ADODB
Partial Module AgenziaDelleEntrateDati

    ''' <summary>
    ''' Loads the complete F24 causal-code list into F24_Codici with one multi-row INSERT, built in
    ''' the shared sql string and run on cn. The method returns normally whether or not the insert
    ''' succeeded. A failure only leaves the command text saved through SalvaInTxtComando.
    ''' </summary>
    Public Sub CaricaF24_Codici()

        ' Every runtime error in this method, including one raised by cn.Execute, jumps to errori
        ' instead of propagating to the caller.
        On Error GoTo errori

        ' Plain assignment rather than appending restarts the shared sql variable, so text left by
        ' earlier commands never leaks into this statement. Values are matched to the column list
        ' by position only. The code goes into Causale, the long description into TipoSoggetto,
        ' the identifier kind into CodiceId, the reference period layout into FormatoRif and a
        ' one-letter section into Formato. If this column list is reordered without reordering
        ' every tuple the same way, each value shifts into a different column.
        sql = "INSERT INTO F24_Codici ("
        ' The vbCrLf joins are only whitespace to SQL. They make each column and each row a
        ' separate line in the text passed to SalvaInTxtComando, which is what makes a failed
        ' command readable.
        sql = sql & vbCrLf & "  Causale"
        ' TipoSoggetto receives the long description, so its declared width must hold the longest
        ' text below, such as the EDFO and EBIF rows at well over a hundred characters. If one
        ' value does not fit and the engine rejects it, the single statement fails and none of the
        ' rows are stored.
        sql = sql & vbCrLf & " , TipoSoggetto"
        ' CodiceId is free text rather than a short code. The list uses about a dozen distinct
        ' spellings, among them 'Matricola INPS (tipo 1)', 'Codice INPS (tipo 2)', 'Non
        ' valorizzato' and 'Lavoratore domestico'. Code that branches on this column has to
        ' compare whole strings exactly as they are written here.
        sql = sql & vbCrLf & " , CodiceId"
        ' FormatoRif must be at least seven characters wide to hold MM/AAAA and NN/AAAA. It must
        ' also accept the empty string that a number of rows store.
        sql = sql & vbCrLf & " , FormatoRif"
        ' Formato needs room for only one character, since each tuple supplies a single capital
        ' letter in this position.
        sql = sql & vbCrLf & " , Formato"
        ' The first tuple has no leading comma and every later tuple starts with " , ". A row
        ' added anywhere must keep that pattern, and the statement must not end with a stray
        ' comma.
        sql = sql & vbCrLf & ") VALUES "
        ' FormatoRif uses one of a few layouts: MMAAAA is six characters with no separator,
        ' MM/AAAA is seven characters with a slash, and there is also NN/AAAA or ''. Formato only
        ' takes D, E or R anywhere in this list. Code that reads these columns back should expect
        ' exactly these strings.
        sql = sql & vbCrLf & "  ('1AST', 'Ente di Assistenza Sanitaria Integrativa per i dipendenti delle aziende del commercio, del turismo e dei servizi', 'Matricola INPS (tipo 1)', 'MMAAAA', 'D')"
        ' Descriptions contain en dashes and accented letters, and the literals carry no N prefix.
        ' On SQL Server such literals are converted through the database code page before storage,
        ' so a character the code page lacks would not be kept as written.
        sql = sql & vbCrLf & " , ('CBS', 'Artigiani–Commercianti Condoni/Bonus Sanzioni', 'Codice INPS (tipo 1)', '', 'R')"
        ' CBS and ABS take section R, while AC and CC just below have the same description and
        ' identifier kind but section D. The section therefore cannot be derived from the
        ' description, and each row's Formato has to be kept as listed.
        sql = sql & vbCrLf & " , ('ABS', 'Artigiani–Commercianti Condoni/Bonus Sanzioni', 'Codice INPS (tipo 1)', '', 'R')"
        sql = sql & vbCrLf & " , ('AC', 'Artigiani–Commercianti Condoni/Bonus Sanzioni', 'Codice INPS (tipo 1)', '', 'D')"
        sql = sql & vbCrLf & " , ('CC', 'Artigiani–Commercianti Condoni/Bonus Sanzioni', 'Codice INPS (tipo 1)', '', 'D')"
        ' The ACIM description ends with a space inside the quotes, so that space is part of the
        ' stored text. EBI1, HTL1, OPNC and a few other rows do the same. Code that compares or
        ' measures descriptions should trim them first.
        sql = sql & vbCrLf & " , ('ACIM', 'Datori di lavoro - anticipazione contributo di ingresso mobilità ', 'Matricola INPS (tipo 1)', 'MM/AAAA', 'D')"
        ' Several codes share one description word for word, such as AF and CF here or the
        ' agricultural and regional groups further down. Causale is the only value that tells such
        ' rows apart, so lookups must go by code, never by description.
        sql = sql & vbCrLf & " , ('AF', 'Artigiani e Commercianti - contributi sul minimale e correnti', 'Codice INPS (tipo 1)', 'MM/AAAA', 'E')"
        ' AF, CF, AP-CP, DM10, P10 and PXX are the only rows with section E, so any handling of E
        ' elsewhere affects just these six codes.
        sql = sql & vbCrLf & " , ('CF', 'Artigiani e Commercianti - contributi sul minimale e correnti', 'Codice INPS (tipo 1)', 'MM/AAAA', 'E')"
        ' A long stretch of rows below pairs 'Matricola INPS (tipo 1)' with MMAAAA and section D.
        ' The exceptions are scattered through it, so each column still has to be read from its
        ' own row rather than assumed from the neighbours.
        sql = sql & vbCrLf & " , ('ANBA', 'Ente Nazionale Bilaterale Lavoro Impresa e Agricoltura E.N.B.L.I.A.', 'Matricola INPS (tipo 1)', 'MMAAAA', 'D')"
        ' AP-CP is the only code with a hyphen. At five characters it is also the longest Causale
        ' in the list, so the Causale column has to hold at least five characters.
        sql = sql & vbCrLf & " , ('AP-CP', 'Artigiani e Commercianti - contributi extra minimale e correnti', 'Codice INPS (tipo 1)', 'MM/AAAA', 'E')"
        ' APMF is the first row whose identifier kind is 'Codice fiscale persona fisica'. CPMF,
        ' DOM2, LPMF, PFAC, PFCP and PFLP use the same string, while PCAS further down uses a
        ' longer variant of it.
        sql = sql & vbCrLf & " , ('APMF', 'Gestione artigiani - Contributi a percentuale richiesti a seguito di accertamento fiscale', 'Codice fiscale persona fisica', 'MMAAAA', 'D')"
        ' Apostrophes inside descriptions are written as backticks, as in dell`Artigianato,
        ' because a plain single quote would close the SQL literal early. Any new description
        ' containing a real apostrophe must double it ('') or the statement no longer parses, and
        ' then no row at all is inserted.
        sql = sql & vbCrLf & " , ('ART1', 'Fondo di Assistenza Sanitaria Integrativa per i Lavoratori dell`Artigianato-SAN.ARTI', 'Matricola INPS (tipo 1)', 'MM/AAAA', 'D')"
        ' Codes with digits, such as ASI1, ASS1, DM10 and 1AST with its leading digit, are quoted
        ' like every other code. They are stored as text, and their digits stay exactly as
        ' written.
        sql = sql & vbCrLf & " , ('ASI1', 'ASICOOP - Fondo Assistenza Sanitaria Integrativa per i lavoratori di Cooperative', 'Matricola INPS (tipo 1)', 'MMAAAA', 'D')"
        sql = sql & vbCrLf & " , ('ASIM', 'Fondo ASIM - Ente di assistenza sanitaria integrativa per i dipendenti delle imprese esercenti servizi di pulizia e servizi integrati/multiservizi', 'Matricola INPS (tipo 1)', 'MMAAAA', 'D')"
        sql = sql & vbCrLf & " , ('ASPO', 'Cassa Portieri', 'Matricola INPS (tipo 1)', 'MMAAAA', 'D')"
        ' ASS is one of four rows whose identifier kind is 'Filiale azienda'. EMCO, CXX and C10
        ' are the others.
        sql = sql & vbCrLf & " , ('ASS', 'Associati in partecipazione', 'Filiale azienda', 'MM/AAAA', 'D')"
        sql = sql & vbCrLf & " , ('ASS1', 'Fondo Integrativo del Servizio Sanitario Nazionale ASSICURMED', 'Matricola INPS (tipo 1)', 'MMAAAA', 'D')"
        sql = sql & vbCrLf & " , ('ASSP', 'Contributi di assistenza sanitaria supplementare', 'Matricola INPS (tipo 1)', 'MM/AAAA', 'D')"
        ' The double space inside this description is stored verbatim, like those in EBAN, FIPP
        ' and several other rows. An equality lookup built from typed or whitespace-normalised
        ' text would therefore not match it.
        sql = sql & vbCrLf & " , ('BINT', 'Ente Bilaterale Intercategoriale  EBINT', 'Matricola INPS (tipo 1)', 'MMAAAA', 'D')"
        sql = sql & vbCrLf & " , ('CALL', 'Ente Bilaterale Nazionale dei Call Center ENBICALL', 'Matricola INPS (tipo 1)', 'MMAAAA', 'D')"
        ' CCNL uses MM/AAAA while the rows around it use MMAAAA. The period layout does not follow
        ' from the description style or the identifier kind, so it must be taken from each row.
        sql = sql & vbCrLf & " , ('CCNL', 'Contributo di finanziamento dell`Ente Bilaterale della pesca (EBI PESCA)', 'Matricola INPS (tipo 1)', 'MM/AAAA', 'D')"
        sql = sql & vbCrLf & " , ('CIFE', 'Datori di lavoro - Contributi per il finanziamento dell`Ente Bilaterale Settore Privato- E.BI.NA.S.PRI', 'Matricola INPS (tipo 1)', 'MMAAAA', 'D')"
        sql = sql & vbCrLf & " , ('CLIS', 'Ente Nazionale Bilaterale Lavoro Impresa e Sanità – E.N.B.L.I.S.', 'Matricola INPS (tipo 1)', 'MMAAAA', 'D')"
        sql = sql & vbCrLf & " , ('CPMF', 'Gestione commercianti - Contributi a percentuale richiesti a seguito di accertamento fiscale', 'Codice fiscale persona fisica', 'MMAAAA', 'D')"
        sql = sql & vbCrLf & " , ('CUST', 'FONDO COASCO', 'Matricola INPS (tipo 1)', 'MMAAAA', 'D')"
        ' DLAA and DLAS store no period layout and section D. BLAA, BPCF and BLAS near the end
        ' share the same 'Agricoli' description and identifier kind but carry section R.
        sql = sql & vbCrLf & " , ('DLAA', 'Agricoli', 'Codice INPS (tipo 2)', '', 'D')"
        sql = sql & vbCrLf & " , ('DLAS', 'Agricoli', 'Codice INPS (tipo 2)', '', 'D')"
        sql = sql & vbCrLf & " , ('DM10', 'DM10 attivi, passivi, insoluti', 'Matricola INPS (tipo 1)', 'MM/AAAA', 'E')"
        ' DMC is one of the rows with an empty FormatoRif. Code that formats a reference period
        ' from this column needs a path for rows that supply no layout at all.
        sql = sql & vbCrLf & " , ('DMC', 'Area DM - Condono', 'Matricola INPS (tipo 1)', '', 'D')"
        sql = sql & vbCrLf & " , ('DMDP', 'Rate dilazioni previdenziali', 'Matricola INPS (tipo 1)', 'MM/AAAA', 'D')"
        ' DMDD repeats every column of DMDP except the code. SSDP and SSDD further down follow the
        ' same pattern, so only Causale separates each pair.
        sql = sql & vbCrLf & " , ('DMDD', 'Rate dilazioni previdenziali', 'Matricola INPS (tipo 1)', 'MM/AAAA', 'D')"
        sql = sql & vbCrLf & " , ('DMRA', 'DMRA rettificativi', 'Matricola INPS (tipo 1)', 'MM/AAAA', 'D')"
        ' DMRP is the only row of the DM group in section R. Its neighbours DMRA and DM10 use D
        ' and E.
        sql = sql & vbCrLf & " , ('DMRP', 'Rettifiche da mod. DM10/2', 'Matricola INPS (tipo 1)', 'MM/AAAA', 'R')"
        ' DOM1 and DOM3 store 'Lavoratore domestico' as identifier kind. POC, POS, POSI, COC, COS
        ' and COSI further down do the same, even though their descriptions differ.
        sql = sql & vbCrLf & " , ('DOM1', 'Datori di lavoro domestico', 'Lavoratore domestico', 'MM/AAAA', 'D')"
        sql = sql & vbCrLf & " , ('DOM2', 'Datori di lavoro domestico (condono Legge 140/1997)', 'Codice fiscale persona fisica', '', 'D')"
        sql = sql & vbCrLf & " , ('DOM3', 'Area lavoratori domestici - recupero crediti LD03', 'Lavoratore domestico', 'MMAAAA', 'D')"
        ' 'Non valorizzato' is an ordinary non-empty string, not a NULL, so a check for rows
        ' without an identifier must compare against this text. DPPI, P10, PXX, P10R, PXXR and
        ' PSCO store it.
        sql = sql & vbCrLf & " , ('DPPI', 'Gestione 10% professionisti - Rate ed interessi', 'Non valorizzato', 'MM/AAAA', 'D')"
        ' DSOS is the only row whose identifier kind is 'Calamità'.
        sql = sql & vbCrLf & " , ('DSOS', 'DM - calamità', 'Calamità', 'MMAAAA', 'D')"
        ' The angle brackets and en dashes in this description are plain characters inside the
        ' quotes. SQL gives them no meaning, so they reach the table as written, apart from the
        ' code-page conversion noted earlier.
        sql = sql & vbCrLf & " , ('EART', 'Ente Bilaterale Confimprese Italia – CSE dell`Artigianato in breve <EBICC ARTIGIANATO>', 'Matricola INPS (tipo 1)', 'MMAAAA', 'D')"
        sql = sql & vbCrLf & " , ('EB04', 'Ente Bilaterale Settore Privato (EBISEP)', 'Matricola INPS (tipo 1)', 'MMAAAA', 'D')"
        sql = sql & vbCrLf & " , ('EB16', 'Ente Nazionale Bilaterale Italiano ENBITAL', 'Matricola INPS (tipo 1)', 'MMAAAA', 'D')"
        sql = sql & vbCrLf & " , ('EBA1', 'Contributo di finanziamento dell`Ente Bilaterale dell`artigianato per la formazione e la sicurrezza EBAFOS', 'Matricola INPS (tipo 1)', 'MM/AAAA', 'D')"
        sql = sql & vbCrLf & " , ('EBAG', 'Ente Bilaterale Contrattuale Nazionale per l`Agricoltura e l`Agroalimentare – E.BI.AGRI.', 'Matricola INPS (tipo 1)', 'MMAAAA', 'D')"
        ' The commas in this description, and in others like it, sit inside quotes, so the parser
        ' does not treat them as value separators and the tuple still has five values. If a
        ' closing quote were lost, those commas would split the text into extra values and the
        ' statement would be rejected.
        sql = sql & vbCrLf & " , ('EBAI', 'Ente Bilaterale Artigianato Industria e Servizi EBAIS, Ente Bilaterale', 'Matricola INPS (tipo 1)', 'MMAAAA', 'D')"
        ' EBAN uses 'Codice INPS (tipo 2)' with MMAAAA, unlike the 'Matricola INPS (tipo 1)' rows
        ' on either side of it.
        sql = sql & vbCrLf & " , ('EBAN', 'Ente Bilaterale Agricolo Nazionale  E.B.A.N.', 'Codice INPS (tipo 2)', 'MMAAAA', 'D')"
        sql = sql & vbCrLf & " , ('EBAP', 'Ente Bilaterale Autonomo Settore Privato – E.BI.A.S.P.', 'Matricola INPS (tipo 1)', 'MMAAAA', 'D')"
        sql = sql & vbCrLf & " , ('EBAR', 'Datori di lavoro - contributi per il finanziamento dell`Ente bilaterale EBAR', 'Matricola INPS (tipo 1)', 'MMAAAA', 'D')"
        sql = sql & vbCrLf & " , ('EBAS', 'EBAS – Ente Bilaterale Autoscuole e Studi', 'Matricola INPS (tipo 1)', 'MMAAAA', 'D')"
        sql = sql & vbCrLf & " , ('EBAT', 'Ente Bilaterale Nazionale per l`Artigianato e il Terziario - E.BI.N.AR.T.', 'Matricola INPS (tipo 1)', 'MMAAAA', 'D')"
        sql = sql & vbCrLf & " , ('EBC1', 'Ente Bilaterale EBILCOOP', 'Matricola INPS (tipo 1)', 'MMAAAA', 'D')"
        sql = sql & vbCrLf & " , ('EBCA', 'Ente Bilaterale CSE ANAI degli Studi Professionali Legali - EBICA STUDI LEGALI', 'Matricola INPS (tipo 1)', 'MMAAAA', 'D')"
        sql = sql & vbCrLf & " , ('EBCD', 'E.BI.N.CONF. - Ente Bilaterale Nazionale Confederale', 'Matricola INPS (tipo 1)', 'MMAAAA', 'D')"
        sql = sql & vbCrLf & " , ('EBCE', 'Finanziamento Enti Bilaterali CED', 'Matricola INPS (tipo 1)', 'MMAAAA', 'D')"
        ' EBCM and the next row, EBTU, share their whole description, identifier kind, layout and
        ' section.
        sql = sql & vbCrLf & " , ('EBCM', 'Contributi dovuti dai datori di lavoro per finanziamento di Enti Bilaterali (Commercio, Turismo)', 'Matricola INPS (tipo 1)', 'MMAAAA', 'D')"
        sql = sql & vbCrLf & " , ('EBTU', 'Contributi dovuti dai datori di lavoro per finanziamento di Enti Bilaterali (Commercio, Turismo)', 'Matricola INPS (tipo 1)', 'MMAAAA', 'D')"
        sql = sql & vbCrLf & " , ('EBCO', 'Ente Bilaterale Confederale E.BI.CONF.', 'Matricola INPS (tipo 1)', 'MMAAAA', 'D')"
        sql = sql & vbCrLf & " , ('EBCT', 'Ente Bilaterale Contrattuale Nazionale per il Turismo E.BI.TUR.', 'Matricola INPS (tipo 1)', 'MMAAAA', 'D')"
        sql = sql & vbCrLf & " , ('EBFC', 'Ente Bilaterale Nazionale Sicurezza Antincendio, Installazione, Manutenzione, Progettazione e Formazione  <EBSA>', 'Matricola INPS (tipo 1)', 'MMAAAA', 'D')"
        sql = sql & vbCrLf & " , ('EBG1', 'E.BI.GEN. – UGL/CONFIMEA Ente Bilaterale Generale', 'Matricola INPS (tipo 1)', 'MMAAAA', 'D')"
        sql = sql & vbCrLf & " , ('EBG9', 'Ente Bilaterale Generale EN.BIL.GEN. Ente Bilaterale nazionale', 'Matricola INPS (tipo 1)', 'MMAAAA', 'D')"
        sql = sql & vbCrLf & " , ('EBI1', 'Ente Bilaterale Piccole Imprese e Cooperative in breve E.BI.P.I.C. ', 'Matricola INPS (tipo 1)', 'MMAAAA', 'D')"
        sql = sql & vbCrLf & " , ('EBI7', 'E.B.I. Ente Bilaterale Italia', 'Matricola INPS (tipo 1)', 'MMAAAA', 'D')"
        sql = sql & vbCrLf & " , ('EBIC', 'EBICOST - Ente Bilaterale Commercio Servizi Turismo', 'Matricola INPS (tipo 1)', 'MMAAAA', 'D')"
        sql = sql & vbCrLf & " , ('EBIF', 'Ente Bilaterale per la Formazione Professionalizzante in Artigianato, Agricoltura, Costruzioni, Industria, Servizi e delle Attività socio Educative EBIFORM', 'Matricola INPS (tipo 1)', 'MMAAAA', 'D')"
        ' This description has a double space before the bracketed name and also ends with a space
        ' inside the quotes. Both are stored as part of the value.
        sql = sql & vbCrLf & " , ('EBIG', 'Ente Bilaterale Generale della Sicurezza e del Terziario  <EBIGEST> ', 'Matricola INPS (tipo 1)', 'MMAAAA', 'D')"
        sql = sql & vbCrLf & " , ('EBIL', 'Ente Bilaterale Nazionale Imprese e Lavoratori - EBIL', 'Matricola INPS (tipo 1)', 'MMAAAA', 'D')"
        sql = sql & vbCrLf & " , ('EBIM', 'Ente Bilaterale Confimprese Italia – CSE, in sigla EBICC MULTISERVIZI Ente Bilaterale nazionale', 'Matricola INPS (tipo 1)', 'MMAAAA', 'D')"
        sql = sql & vbCrLf & " , ('EBIP', 'Ente Bilaterale EBILP –  Ente Bilaterale Nazionale delle libere professioni', 'Matricola INPS (tipo 1)', 'MMAAAA', 'D')"
        sql = sql & vbCrLf & " , ('EBIS', 'EBISport - Ente Bilaterale Nazionale degli impianti ed attività sportive profit e non profit', 'Matricola INPS (tipo 1)', 'MMAAAA', 'D')"
        sql = sql & vbCrLf & " , ('EBIT', 'EBIT - Ente Bilaterale Nazionale Industria Turistica', 'Matricola INPS (tipo 1)', 'MMAAAA', 'D')"
        sql = sql & vbCrLf & " , ('EBL1', 'Ente Nazionale Bilaterale (E.N.Bi.)', 'Matricola INPS (tipo 1)', 'MMAAAA', 'D')"
        sql = sql & vbCrLf & " , ('EBLC', 'Ente Nazionale Bilaterale Lavoro Impresa e Costruzioni E.N.B.L.I.C.', 'Matricola INPS (tipo 1)', 'MMAAAA', 'D')"
        sql = sql & vbCrLf & " , ('EBLE', 'Ente Bilaterale del Terziario EBILTER', 'Matricola INPS (tipo 1)', 'MMAAAA', 'D')"
        sql = sql & vbCrLf & " , ('EBMC', 'Ente Bilaterale Metalmeccanici – EBM', 'Matricola INPS (tipo 1)', 'MMAAAA', 'D')"
        sql = sql & vbCrLf & " , ('EBMS', 'Ente Bilaterale Metalmeccanici e Servizi – En.Bi.M.S.', 'Matricola INPS (tipo 1)', 'MMAAAA', 'D')"
        sql = sql & vbCrLf & " , ('EBNA', 'Datori di lavoro - Contributi per il finanziamento dell`Ente bilaterale settore artigianato', 'Matricola INPS (tipo 1)', 'MMAAAA', 'D')"
        sql = sql & vbCrLf & " , ('EBNS', 'Ente Bilaterale  Nazionale Scuola <EBINS> ', 'Matricola INPS (tipo 1)', 'MMAAAA', 'D')"
        sql = sql & vbCrLf & " , ('EBPA', 'Datori di lavoro - Contributi per finanziamento Ente bilaterale per l`Artigianato', 'Matricola INPS (tipo 1)', 'MMAAAA', 'D')"
        sql = sql & vbCrLf & " , ('EBSA', 'Ente Bilaterale Contrattuale Nazionale per la Sanità Privata - E.B.SA.P.', 'Matricola INPS (tipo 1)', 'MMAAAA', 'D')"
        sql = sql & vbCrLf & " , ('EBSP', 'Ente Bilaterale Nazionale Settore Privato  E.BI.NA.S.P.', 'Matricola INPS (tipo 1)', 'MMAAAA', 'D')"
        sql = sql & vbCrLf & " , ('EBTI', 'Ente Bilaterale Terziario Italiano (E.B.T.I.)', 'Matricola INPS (tipo 1)', 'MMAAAA', 'D')"
        sql = sql & vbCrLf & " , ('EBTR', 'Ente Bilaterale Confimprese Italia - CSE – Ebicc Trasporti', 'Matricola INPS (tipo 1)', 'MMAAAA', 'D')"
        sql = sql & vbCrLf & " , ('EBTS', 'Ente Mutualistico Bilaterale Contrattuale Nazionale per il Turismo e Servizi - E.M.B.P.T.S.', 'Matricola INPS (tipo 1)', 'MMAAAA', 'D')"
        sql = sql & vbCrLf & " , ('EBVS', 'Ente Bilaterale Nazionale Artigianato E.N.Bi.Art.', 'Matricola INPS (tipo 1)', 'MMAAAA', 'D')"
        sql = sql & vbCrLf & " , ('EDFO', 'Ente Paritetico nazionale per la formazione professionale e la tutela della salute e della sicurezza nei luoghi di lavoro nel settore dell`edilizia e affini  EDILFORMA ITALIA', 'Matricola INPS (tipo 1)', 'MMAAAA', 'D')"
        sql = sql & vbCrLf & " , ('EFEI', 'Ente Formazione Edile Italia in breve <E.F.E.I> Ente Bilaterale Nazionale ', 'Matricola INPS (tipo 1)', 'MMAAAA', 'D')"
        sql = sql & vbCrLf & " , ('EGB1', 'Ente Generale Bilaterale EN.GE.B.', 'Matricola INPS (tipo 1)', 'MMAAAA', 'D')"
        sql = sql & vbCrLf & " , ('EILA', 'Ente Bilaterale per le Imprese e i Lavoratori Autonomi EBILA', 'Matricola INPS (tipo 1)', 'MMAAAA', 'D')"
        sql = sql & vbCrLf & " , ('ELAV', 'E.LAV. - Ente Bilaterale dei Lavoratori', 'Matricola INPS (tipo 1)', 'MMAAAA', 'D')"
        ' EMCO and EMLA both begin with the same description but take different identifier kinds,
        ' 'Filiale azienda' and 'Codice INPS (tipo 2)'.
        sql = sql & vbCrLf & " , ('EMCO', 'Regolarizzazione lavoro sommerso -Collaboratori continuativi', 'Filiale azienda', 'MMAAAA', 'D')"
        sql = sql & vbCrLf & " , ('EMLA', 'Regolarizzazione lavoro sommerso - Lavoratori agricoli', 'Codice INPS (tipo 2)', 'MMAAAA', 'D')"
        sql = sql & vbCrLf & " , ('ENAB', 'ENTE NAZIONALE  AUTONOMO BILATERALE E.N.A.B. IMPRESE', 'Matricola INPS (tipo 1)', 'MMAAAA', 'D')"
        sql = sql & vbCrLf & " , ('ENBA', 'Datori di lavoro - contributi per il finanziamento dell`Ente Bilaterale ENBASS', 'Matricola INPS (tipo 1)', 'MMAAAA', 'D')"
        sql = sql & vbCrLf & " , ('ENBC', 'Ente Bilaterale Confederale EN.BI.C.', 'Matricola INPS (tipo 1)', 'MMAAAA', 'D')"
        sql = sql & vbCrLf & " , ('ENBF', 'Ente Bilaterale Federale EN.BI.F.', 'Matricola INPS (tipo 1)', 'MMAAAA', 'D')"
        sql = sql & vbCrLf & " , ('ENBI', 'Ente Nazionale Bilaterale del Terziario-EBITEN', 'Matricola INPS (tipo 1)', 'MMAAAA', 'D')"
        sql = sql & vbCrLf & " , ('ENBL', 'Ente Nazionale Bilaterale Lavoro e Impresa – E.N.B.L.I.', 'Matricola INPS (tipo 1)', 'MMAAAA', 'D')"
        sql = sql & vbCrLf & " , ('ENBP', 'Ente Nazionale Bilaterale Lavoro Impresa e Pesca E.N.B.L.I.P.', 'Matricola INPS (tipo 1)', 'MMAAAA', 'D')"
        sql = sql & vbCrLf & " , ('ENBT', 'Ente Nazionale Bilaterale Lavoro Impresa e Terziario E.N.B.L.I.T.', 'Matricola INPS (tipo 1)', 'MMAAAA', 'D')"
        sql = sql & vbCrLf & " , ('ENFE', 'Ente Nazionale per la Formazione e l`Ambiente -  ENFEA', 'Matricola INPS (tipo 1)', 'MMAAAA', 'D')"
        sql = sql & vbCrLf & " , ('ENP1', 'Ente Nazionale per i Patti Bilaterali ENPABIL', 'Matricola INPS (tipo 1)', 'MMAAAA', 'D')"
        sql = sql & vbCrLf & " , ('EPAR', 'Ente Paritetico C.I.F.A. - CONFSAL', 'Matricola INPS (tipo 1)', 'MMAAAA', 'D')"
        sql = sql & vbCrLf & " , ('ESIT', 'Ente Nazionale Bilaterale Sicurezza, Investigazioni e Tutela <ENBISIT>', 'Matricola INPS (tipo 1)', 'MMAAAA', 'D')"
        sql = sql & vbCrLf & " , ('EST1', 'Datori di lavoro - Contributi per il finanziamento dell`Ente di Assistenza Sanitaria Integrativa Fondo Est', 'Matricola INPS (tipo 1)', 'MMAAAA', 'D')"
        sql = sql & vbCrLf & " , ('FASD', 'Fondo di Assistenza Sanitaria per i Dipendenti dei servizi Ambientali - FASDA', 'Matricola INPS (tipo 1)', 'MMAAAA', 'D')"
        sql = sql & vbCrLf & " , ('FAST', 'Fondo per i Dipendenti da Aziende Settore Turismo FAST', 'Matricola INPS (tipo 1)', 'MMAAAA', 'D')"
        sql = sql & vbCrLf & " , ('FAVP', 'Fondo di Assistenza Sanitaria Integrativa Vigilanza Privata <FASIV>', 'Matricola INPS (tipo 1)', 'MMAAAA', 'D')"
        sql = sql & vbCrLf & " , ('FEDA', 'Ente bilaterale aziende private - E.BI.AP.', 'Matricola INPS (tipo 1)', 'MMAAAA', 'D')"
        sql = sql & vbCrLf & " , ('FIPP', 'Federazione Panificatori  Pasticceri', 'Matricola INPS (tipo 1)', 'MMAAAA', 'D')"
        sql = sql & vbCrLf & " , ('FOSI', 'FORMASICURO – Ente Paritetico Nazionale', 'Matricola INPS (tipo 1)', 'MMAAAA', 'D')"
        sql = sql & vbCrLf & " , ('FSL1', 'Fondo SANIOLG – Fondo integrativo del servizio sanitario nazionale – Associazione non riconosciuta', 'Matricola INPS (tipo 1)', 'MMAAAA', 'D')"
        sql = sql & vbCrLf & " , ('HTL1', 'Datori di lavoro - contributi per finanziamento di Federalberghi ', 'Matricola INPS (tipo 1)', 'MMAAAA', 'D')"
        sql = sql & vbCrLf & " , ('INVE', 'Ente Bilaterale Nazionale Investigazioni e Sicurezza Privata (E.BI.N.I.S.P.) ', 'Matricola INPS (tipo 1)', 'MMAAAA', 'D')"
        ' LAA, PCF, LAAP and PCFP, together with PCFS below, are the only rows that use NN/AAAA.
        ' Its first two places read NN rather than MM, so a parser that recognises only the MM
        ' layouts must handle it as a separate case.
        sql = sql & vbCrLf & " , ('LAA', 'Lavoratori autonomi agricoli e PC/CF', 'Codice INPS (tipo 2)', 'NN/AAAA', 'D')"
        sql = sql & vbCrLf & " , ('PCF', 'Lavoratori autonomi agricoli e PC/CF', 'Codice INPS (tipo 2)', 'NN/AAAA', 'D')"
        sql = sql & vbCrLf & " , ('LAAP', 'Lavoratori autonomi agricoli e PC/CF', 'Codice INPS (tipo 2)', 'NN/AAAA', 'D')"
        sql = sql & vbCrLf & " , ('PCFP', 'Lavoratori autonomi agricoli e PC/CF', 'Codice INPS (tipo 2)', 'NN/AAAA', 'D')"
        ' LAS, LASP and LASS differ in description only by their endings, so a lookup on the
        ' shared opening words would return all three.
        sql = sql & vbCrLf & " , ('LAS', 'Aziende agricole per OTI e OTD - contributi correnti', 'Codice INPS (tipo 2)', 'MM/AAAA', 'D')"
        sql = sql & vbCrLf & " , ('LASP', 'Aziende agricole per OTI e OTD - contributi pregressi', 'Codice INPS (tipo 2)', 'MM/AAAA', 'D')"
        sql = sql & vbCrLf & " , ('LASS', 'Aziende agricole per OTI e OTD - contributi pregressi - SSN', 'Codice INPS (tipo 2)', 'MM/AAAA', 'D')"
        sql = sql & vbCrLf & " , ('LAV1', 'Ente Bilaterale Nazionale EBILAV', 'Matricola INPS (tipo 1)', 'MMAAAA', 'D')"
        sql = sql & vbCrLf & " , ('LPMF', 'Gestione liberi professionisti - Contributi a percentuale richiesti a seguito di accertamento fiscale', 'Codice fiscale persona fisica', 'MMAAAA', 'D')"
        sql = sql & vbCrLf & " , ('MET1', 'METASALUTE -  Fondo Sanitario Lavoratori Metalmeccanici e istallazione impianti', 'Matricola INPS (tipo 1)', 'MMAAAA', 'D')"
        sql = sql & vbCrLf & " , ('MI53', 'Ente Bilaterale Contrattuale  per la Vigilanza e la Sicurezza EN.BI.VI.SI.', 'Matricola INPS (tipo 1)', 'MMAAAA', 'D')"
        sql = sql & vbCrLf & " , ('MOBL', 'Mobilità lunga', 'Matricola INPS (tipo 1)', 'MMAAAA', 'D')"
        sql = sql & vbCrLf & " , ('OBIL', 'Ente Bilaterale – Organismo Bilaterale Italiano Lavoro OBIL', 'Matricola INPS (tipo 1)', 'MMAAAA', 'D')"
        sql = sql & vbCrLf & " , ('ONBS', 'Datori di lavoro - contributi per il finanziamento dell`Ente bilaterale ONBSI', 'Matricola INPS (tipo 1)', 'MMAAAA', 'D')"
        sql = sql & vbCrLf & " , ('OPNC', 'Organismo paritetico nazionale CONFAPI ', 'Matricola INPS (tipo 1)', 'MMAAAA', 'D')"
        ' P10 and PXX keep section E with 'Non valorizzato'. P10R and PXXR just below move to
        ' section D but keep the same identifier kind and layout.
        sql = sql & vbCrLf & " , ('P10', 'Gestione Professionisti', 'Non valorizzato', 'MM/AAAA', 'E')"
        sql = sql & vbCrLf & " , ('PXX', 'Gestione Professionisti', 'Non valorizzato', 'MM/AAAA', 'E')"
        ' P10R and PXXR share their description with POC, POS and POSI further down, but those
        ' rows store 'Lavoratore domestico' and MMAAAA. Identical descriptions can therefore carry
        ' different identifier kinds and layouts.
        sql = sql & vbCrLf & " , ('P10R', 'Gestione Professionisti - Rate e interessi', 'Non valorizzato', 'MM/AAAA', 'D')"
        sql = sql & vbCrLf & " , ('PXXR', 'Gestione Professionisti - Rate e interessi', 'Non valorizzato', 'MM/AAAA', 'D')"
        sql = sql & vbCrLf & " , ('PANE', 'Contributo di finanziamento dell`Ente Bilaterale nazionale della panificazione e attività affini EBIPAN', 'Matricola INPS (tipo 1)', 'MM/AAAA', 'D')"
        ' PCAS is the only row whose identifier kind is 'Codice fiscale persona fisica Oppure
        ' Blank'. An exact match on 'Codice fiscale persona fisica' does not find it, while a
        ' prefix match does.
        sql = sql & vbCrLf & " , ('PCAS', 'Versamenti al fondo pensioni casalinghe', 'Codice fiscale persona fisica Oppure Blank', 'MMAAAA', 'D')"
        sql = sql & vbCrLf & " , ('PCFS', 'PC/CF - contributi pregressi SSN', 'Codice INPS (tipo 2)', 'NN/AAAA', 'D')"
        ' PESC uses 'Matricola INPS (tipo 2)', a string found on no other row and distinct from
        ' 'Codice INPS (tipo 2)'.
        sql = sql & vbCrLf & " , ('PESC', 'Pescatori autonomi', 'Matricola INPS (tipo 2)', 'MM/AAAA', 'D')"
        ' PFAC, PFCP and PFLP differ only in the first word of their descriptions. The slash and
        ' the abbreviation points are ordinary text inside the quotes.
        sql = sql & vbCrLf & " , ('PFAC', 'CONTRIBUTI ARTIGIANI – Definizione agevolata dei processi verbali di constatazione – art. 1 del DL n. 119/2018', 'Codice fiscale persona fisica', 'MMAAAA', 'D')"
        sql = sql & vbCrLf & " , ('PFCP', 'CONTRIBUTI COMMERCIANTI – Definizione agevolata dei processi verbali di constatazione – art. 1 del DL n. 119/2018', 'Codice fiscale persona fisica', 'MMAAAA', 'D')"
        sql = sql & vbCrLf & " , ('PFLP', 'CONTRIBUTI LIBERI PROFESSIONISTI – Definizione agevolata dei processi verbali di constatazione – art. 1 del DL n. 119/2018', 'Codice fiscale persona fisica', 'MMAAAA', 'D')"
        ' POC, POS and POSI form a trio with matching columns, mirrored later by COC, COS and
        ' COSI, which also use 'Lavoratore domestico' and MMAAAA.
        sql = sql & vbCrLf & " , ('POC', 'Gestione Professionisti - Rate e interessi', 'Lavoratore domestico', 'MMAAAA', 'D')"
        sql = sql & vbCrLf & " , ('POS', 'Gestione Professionisti - Rate e interessi', 'Lavoratore domestico', 'MMAAAA', 'D')"
        sql = sql & vbCrLf & " , ('POSI', 'Gestione Professionisti - Rate e interessi', 'Lavoratore domestico', 'MMAAAA', 'D')"
        sql = sql & vbCrLf & " , ('PORT', 'Finanziamento Enti Bilaterali Portieri', 'Matricola INPS (tipo 1)', 'MMAAAA', 'D')"
        sql = sql & vbCrLf & " , ('PRCA', 'Aziende DM -Dilazione on line', 'Matricola INPS (tipo 1)', 'MM/AAAA', 'D')"
        sql = sql & vbCrLf & " , ('PSCO', 'Versamenti al fondo pensioni casalinghe - aziende convenzionate', 'Non valorizzato', 'MM/AAAA', 'D')"
        sql = sql & vbCrLf & " , ('PULI', 'FONDO COASCO ADDETTI ALLE PULIZIE', 'Matricola INPS (tipo 1)', 'MMAAAA', 'D')"
        sql = sql & vbCrLf & " , ('QUAS', 'Cassa assistenza sanitaria quadri - QUAS', 'Matricola INPS (tipo 1)', 'MMAAAA', 'D')"
        sql = sql & vbCrLf & " , ('RC01', 'Crediti previdenziali', 'Matricola INPS (tipo 1)', 'MM/AAAA', 'D')"
        ' RCAD and RCSO are the only rows whose identifier kind is 'Codice univoco di
        ' identificazione del pagamento'. At 47 characters it is the longest CodiceId value in the
        ' list, so that column needs at least this width.
        sql = sql & vbCrLf & " , ('RCAD', 'Recupero Contributo Addizionale CIG', 'Codice univoco di identificazione del pagamento', 'MMAAAA', 'D')"
        ' RCFL, and UNSI further down, store an empty FormatoRif outside the blocks of
        ' blank-layout codes. An empty layout is therefore not tied to one group of neighbouring
        ' codes.
        sql = sql & vbCrLf & " , ('RCFL', 'Recupero sgravi CFL UE', 'Matricola INPS (tipo 1)', '', 'D')"
        sql = sql & vbCrLf & " , ('RCSO', 'Contribuzione addizionale e straordinaria di finanziamento delle prestazioni erogate dai Fondi di solidarietà', 'Codice univoco di identificazione del pagamento', 'MMAAAA', 'D')"
        ' RPCF, KLAA, KPCF, KLAS, RLAA and RLAS are six codes whose remaining columns are
        ' identical.
        sql = sql & vbCrLf & " , ('RPCF', 'Lavoratori agricoli e PC/CF- versamenti IVS', 'Codice INPS (tipo 2)', 'MM/AAAA', 'D')"
        sql = sql & vbCrLf & " , ('KLAA', 'Lavoratori agricoli e PC/CF- versamenti IVS', 'Codice INPS (tipo 2)', 'MM/AAAA', 'D')"
        sql = sql & vbCrLf & " , ('KPCF', 'Lavoratori agricoli e PC/CF- versamenti IVS', 'Codice INPS (tipo 2)', 'MM/AAAA', 'D')"
        sql = sql & vbCrLf & " , ('KLAS', 'Lavoratori agricoli e PC/CF- versamenti IVS', 'Codice INPS (tipo 2)', 'MM/AAAA', 'D')"
        sql = sql & vbCrLf & " , ('RLAA', 'Lavoratori agricoli e PC/CF- versamenti IVS', 'Codice INPS (tipo 2)', 'MM/AAAA', 'D')"
        sql = sql & vbCrLf & " , ('RLAS', 'Lavoratori agricoli e PC/CF- versamenti IVS', 'Codice INPS (tipo 2)', 'MM/AAAA', 'D')"
        ' RSCT and RSLE, with VMCS and VMCF further down, are the only rows using 'Codice INPS
        ' (tipo 3)'.
        sql = sql & vbCrLf & " , ('RSCT', 'Recupero spese CTU', 'Codice INPS (tipo 3)', 'MMAAAA', 'D')"
        sql = sql & vbCrLf & " , ('RSLE', 'Recupero spese legali', 'Codice INPS (tipo 3)', 'MMAAAA', 'D')"
        sql = sql & vbCrLf & " , ('SADP', 'Sanzione amministrativa per incremento addizionale passeggeri – omessa comunicazione', 'Matricola INPS (tipo 1)', 'MM/AAAA', 'D')"
        sql = sql & vbCrLf & " , ('SSDP', 'Recupero crediti sanitari', 'Matricola INPS (tipo 1)', 'MM/AAAA', 'D')"
        sql = sql & vbCrLf & " , ('SSDD', 'Recupero crediti sanitari', 'Matricola INPS (tipo 1)', 'MM/AAAA', 'D')"
        sql = sql & vbCrLf & " , ('TCEB', 'Enti Bilaterali per il Terziario', 'Matricola INPS (tipo 1)', 'MMAAAA', 'D')"
        sql = sql & vbCrLf & " , ('TG15', 'Ente Nazionale Bilaterale per la Formazione E.N.Bi.Form.', 'Matricola INPS (tipo 1)', 'MMAAAA', 'D')"
        sql = sql & vbCrLf & " , ('TUEB', 'Finanziamento Enti Bilaterali Turismo', 'Matricola INPS (tipo 1)', 'MMAAAA', 'D')"
        sql = sql & vbCrLf & " , ('UNSI', 'Unione Nazionale Sindacale Imprenditori e Coltivatori', 'Matricola INPS (tipo 1)', '', 'D')"
        ' This run of three-letter codes has identical description, identifier kind, FormatoRif
        ' and Formato values. Only Causale differs from row to row.
        sql = sql & vbCrLf & " , ('VAL', 'Crediti Servizio Sanitario Nazionale regione xxx', 'Matricola INPS (tipo 1)', '', 'D')"
        sql = sql & vbCrLf & " , ('PIE', 'Crediti Servizio Sanitario Nazionale regione xxx', 'Matricola INPS (tipo 1)', '', 'D')"
        sql = sql & vbCrLf & " , ('LOM', 'Crediti Servizio Sanitario Nazionale regione xxx', 'Matricola INPS (tipo 1)', '', 'D')"
        sql = sql & vbCrLf & " , ('VEN', 'Crediti Servizio Sanitario Nazionale regione xxx', 'Matricola INPS (tipo 1)', '', 'D')"
        sql = sql & vbCrLf & " , ('FRI', 'Crediti Servizio Sanitario Nazionale regione xxx', 'Matricola INPS (tipo 1)', '', 'D')"
        sql = sql & vbCrLf & " , ('LIG', 'Crediti Servizio Sanitario Nazionale regione xxx', 'Matricola INPS (tipo 1)', '', 'D')"
        sql = sql & vbCrLf & " , ('EMI', 'Crediti Servizio Sanitario Nazionale regione xxx', 'Matricola INPS (tipo 1)', '', 'D')"
        sql = sql & vbCrLf & " , ('TOS', 'Crediti Servizio Sanitario Nazionale regione xxx', 'Matricola INPS (tipo 1)', '', 'D')"
        sql = sql & vbCrLf & " , ('MAR', 'Crediti Servizio Sanitario Nazionale regione xxx', 'Matricola INPS (tipo 1)', '', 'D')"
        sql = sql & vbCrLf & " , ('UMB', 'Crediti Servizio Sanitario Nazionale regione xxx', 'Matricola INPS (tipo 1)', '', 'D')"
        sql = sql & vbCrLf & " , ('LAZ', 'Crediti Servizio Sanitario Nazionale regione xxx', 'Matricola INPS (tipo 1)', '', 'D')"
        sql = sql & vbCrLf & " , ('ABR', 'Crediti Servizio Sanitario Nazionale regione xxx', 'Matricola INPS (tipo 1)', '', 'D')"
        sql = sql & vbCrLf & " , ('MOL', 'Crediti Servizio Sanitario Nazionale regione xxx', 'Matricola INPS (tipo 1)', '', 'D')"
        sql = sql & vbCrLf & " , ('CAM', 'Crediti Servizio Sanitario Nazionale regione xxx', 'Matricola INPS (tipo 1)', '', 'D')"
        sql = sql & vbCrLf & " , ('PUG', 'Crediti Servizio Sanitario Nazionale regione xxx', 'Matricola INPS (tipo 1)', '', 'D')"
        sql = sql & vbCrLf & " , ('BAS', 'Crediti Servizio Sanitario Nazionale regione xxx', 'Matricola INPS (tipo 1)', '', 'D')"
        sql = sql & vbCrLf & " , ('CAL', 'Crediti Servizio Sanitario Nazionale regione xxx', 'Matricola INPS (tipo 1)', '', 'D')"
        sql = sql & vbCrLf & " , ('SIC', 'Crediti Servizio Sanitario Nazionale regione xxx', 'Matricola INPS (tipo 1)', '', 'D')"
        sql = sql & vbCrLf & " , ('SAR', 'Crediti Servizio Sanitario Nazionale regione xxx', 'Matricola INPS (tipo 1)', '', 'D')"
        sql = sql & vbCrLf & " , ('TRE', 'Crediti Servizio Sanitario Nazionale regione xxx', 'Matricola INPS (tipo 1)', '', 'D')"
        ' With BOL the run of three-letter codes ends and the list returns to mixed codes, so the
        ' rows are not in alphabetical order of Causale. A SQL table keeps no insertion order, so
        ' any reader that needs a sorted list has to ask for it with ORDER BY.
        sql = sql & vbCrLf & " , ('BOL', 'Crediti Servizio Sanitario Nazionale regione xxx', 'Matricola INPS (tipo 1)', '', 'D')"
        sql = sql & vbCrLf & " , ('VITA', 'Datori di lavoro - Contributi per il finanziamento ente bilaterale settore industria alimentare', 'Matricola INPS (tipo 1)', 'MMAAAA', 'D')"
        sql = sql & vbCrLf & " , ('VMCS', 'Rimborsi visite mediche di controllo', 'Codice INPS (tipo 3)', 'MMAAAA', 'D')"
        sql = sql & vbCrLf & " , ('VMCF', 'Rimborsi visite mediche di controllo', 'Codice INPS (tipo 3)', 'MMAAAA', 'D')"
        sql = sql & vbCrLf & " , ('COC', 'Gestione commitenti - recupero crediti, sanzioni, interessi', 'Lavoratore domestico', 'MMAAAA', 'D')"
        sql = sql & vbCrLf & " , ('COS', 'Gestione commitenti - recupero crediti, sanzioni, interessi', 'Lavoratore domestico', 'MMAAAA', 'D')"
        sql = sql & vbCrLf & " , ('COSI', 'Gestione commitenti - recupero crediti, sanzioni, interessi', 'Lavoratore domestico', 'MMAAAA', 'D')"
        ' CXX and C10 share their description, 'Filiale azienda' and MM/AAAA. As with P10 and PXX,
        ' only the code tells them apart, but here the section is D rather than E.
        sql = sql & vbCrLf & " , ('CXX', 'Gestione Committenti', 'Filiale azienda', 'MM/AAAA', 'D')"
        sql = sql & vbCrLf & " , ('C10', 'Gestione Committenti', 'Filiale azienda', 'MM/AAAA', 'D')"
        ' BLAA, BPCF and BLAS close the section R rows. Together with CBS, ABS and DMRP they are
        ' the only six codes in that section.
        sql = sql & vbCrLf & " , ('BLAA', 'Agricoli', 'Codice INPS (tipo 2)', '', 'R')"
        sql = sql & vbCrLf & " , ('BPCF', 'Agricoli', 'Codice INPS (tipo 2)', '', 'R')"
        sql = sql & vbCrLf & " , ('BLAS', 'Agricoli', 'Codice INPS (tipo 2)', '', 'R')"
        ' APR, API, CPI and CPR share the description of AP-CP word for word but take section D
        ' instead of E, another case where the section must be read from the row rather than
        ' inferred from the text.
        sql = sql & vbCrLf & " , ('APR', 'Artigiani e Commercianti - contributi extra minimale e correnti', 'Codice INPS (tipo 1)', 'MM/AAAA', 'D')"
        sql = sql & vbCrLf & " , ('API', 'Artigiani e Commercianti - contributi extra minimale e correnti', 'Codice INPS (tipo 1)', 'MM/AAAA', 'D')"
        sql = sql & vbCrLf & " , ('CPI', 'Artigiani e Commercianti - contributi extra minimale e correnti', 'Codice INPS (tipo 1)', 'MM/AAAA', 'D')"
        sql = sql & vbCrLf & " , ('CPR', 'Artigiani e Commercianti - contributi extra minimale e correnti', 'Codice INPS (tipo 1)', 'MM/AAAA', 'D')"
        ' AFP, CFP, APP and CPP form a four-code group whose columns match in everything but
        ' Causale.
        sql = sql & vbCrLf & " , ('AFP', 'Artigiani e Commercianti - contributi anni pregressi', 'Codice INPS (tipo 1)', 'MM/AAAA', 'D')"
        sql = sql & vbCrLf & " , ('CFP', 'Artigiani e Commercianti - contributi anni pregressi', 'Codice INPS (tipo 1)', 'MM/AAAA', 'D')"
        sql = sql & vbCrLf & " , ('APP', 'Artigiani e Commercianti - contributi anni pregressi', 'Codice INPS (tipo 1)', 'MM/AAAA', 'D')"
        sql = sql & vbCrLf & " , ('CPP', 'Artigiani e Commercianti - contributi anni pregressi', 'Codice INPS (tipo 1)', 'MM/AAAA', 'D')"
        ' The fourteen codes from AD to CRMN share every column except Causale.
        sql = sql & vbCrLf & " , ('AD', 'Artigiani e Commercianti - recupero', 'Codice INPS (tipo 1)', 'MM/AAAA', 'D')"
        sql = sql & vbCrLf & " , ('AR', 'Artigiani e Commercianti - recupero', 'Codice INPS (tipo 1)', 'MM/AAAA', 'D')"
        sql = sql & vbCrLf & " , ('ARI', 'Artigiani e Commercianti - recupero', 'Codice INPS (tipo 1)', 'MM/AAAA', 'D')"
        sql = sql & vbCrLf & " , ('ARM', 'Artigiani e Commercianti - recupero', 'Codice INPS (tipo 1)', 'MM/AAAA', 'D')"
        sql = sql & vbCrLf & " , ('CD', 'Artigiani e Commercianti - recupero', 'Codice INPS (tipo 1)', 'MM/AAAA', 'D')"
        sql = sql & vbCrLf & " , ('CR', 'Artigiani e Commercianti - recupero', 'Codice INPS (tipo 1)', 'MM/AAAA', 'D')"
        sql = sql & vbCrLf & " , ('CRI', 'Artigiani e Commercianti - recupero', 'Codice INPS (tipo 1)', 'MM/AAAA', 'D')"
        sql = sql & vbCrLf & " , ('CRM', 'Artigiani e Commercianti - recupero', 'Codice INPS (tipo 1)', 'MM/AAAA', 'D')"
        sql = sql & vbCrLf & " , ('ARN', 'Artigiani e Commercianti - recupero', 'Codice INPS (tipo 1)', 'MM/AAAA', 'D')"
        sql = sql & vbCrLf & " , ('ARIN', 'Artigiani e Commercianti - recupero', 'Codice INPS (tipo 1)', 'MM/AAAA', 'D')"
        sql = sql & vbCrLf & " , ('ARMN', 'Artigiani e Commercianti - recupero', 'Codice INPS (tipo 1)', 'MM/AAAA', 'D')"
        sql = sql & vbCrLf & " , ('CRN', 'Artigiani e Commercianti - recupero', 'Codice INPS (tipo 1)', 'MM/AAAA', 'D')"
        sql = sql & vbCrLf & " , ('CRIN', 'Artigiani e Commercianti - recupero', 'Codice INPS (tipo 1)', 'MM/AAAA', 'D')"
        ' Nothing follows the last tuple's closing parenthesis before cn.Execute, so a row
        ' appended after this one needs only its own leading separator and no other change.
        sql = sql & vbCrLf & " , ('CRMN', 'Artigiani e Commercianti - recupero', 'Codice INPS (tipo 1)', 'MM/AAAA', 'D')"

        ' All 220 rows go to the database in this single statement, so cn must already be open
        ' when the method is called. Nothing deletes existing rows first. Running this on a filled
        ' table inserts the whole set again, or fails at the first repeated Causale if the table
        ' enforces uniqueness on it. The multi-row VALUES list needs an engine that accepts that
        ' syntax. SQL Server, for example, caps one VALUES list at 1000 rows, so growing this list
        ' past that size would need the statement split.
        cn.Execute(sql)

        ' Without this exit the success path would fall through into errori and save a command
        ' that actually ran.
        Exit Sub

' Labels in Visual Basic are local to their procedure, so errori does not clash with the Errore
' labels in the other loaders. Its spelling only has to match the On Error line of this method.
errori:
        ' sql still holds the complete statement at this point, so the saved text is the whole
        ' INSERT with every row, not just the part that broke.
        SalvaInTxtComando(sql)
        ' Resume Next goes back to the statement after the one that raised the error. When
        ' cn.Execute fails, that statement is Exit Sub, so the method returns normally and the
        ' caller gets no sign that the rows were not inserted. An error raised in string building
        ' would instead resume at the next concatenation, and building would go on.
        Resume Next

    End Sub

End Module
