' Builds one INSERT for the F24_Codici lookup table by concatenating, in sql, a column list and
' 220 five-value tuples, then hands that single text to cn.Execute. Neither sql nor cn is declared
' in this method. The region and province loaders in this module use them too and also overwrite
' sql, so these loaders must run one at a time. None of the tuples holds a region id or a province
' abbreviation, so CaricaF24_Codici can run before or after those loaders. The method takes no
' parameters and every value is a literal, so nothing from a caller reaches the statement.
Partial Module AgenziaDelleEntrateDati


    ''' <summary>
    ''' Writes the fixed list of F24 codes into F24_Codici with one multi-row INSERT. Nothing is
    ''' read or checked first. On a table that already holds these codes, it either adds a second
    ''' copy of every row or, where Causale is keyed, fails the whole statement. In that case only
    ''' the text log records the failure, because the method never passes a failed insert back to
    ''' its caller.
    ''' </summary>
    Public Sub CaricaF24_Codici()

        ' Every runtime error from here to the end jumps to Errore. The only call that touches the
        ' database is cn.Execute, so that is where an insert failure is raised.
        On Error GoTo Errore

        ' Assigning rather than appending drops whatever sql held before, so the text logged on
        ' failure holds only this statement.
        sql = "INSERT INTO F24_Codici ("
        ' The column list fixes the meaning of each tuple position. The code goes to Causale, the
        ' description text to TipoSoggetto, the identifier type to CodiceId, the reference-period
        ' format to FormatoRif and the one-letter kind to Formato. Every row below must list
        ' exactly five values in this order.
        sql = sql & vbCrLf & "  Causale"
        ' The column list uses the same leading-comma layout as the tuples, and only Causale has
        ' no comma. A sixth column needs one more " , Name" line here and a sixth value in the
        ' same place in all 220 tuples, because a single tuple with the wrong count makes the
        ' database reject the whole statement.
        sql = sql & vbCrLf & " , TipoSoggetto"
        ' CodiceId gets a descriptive phrase rather than a number or key, for example 'Filiale
        ' azienda' for ASS, EMCO, CXX and C10. Anything that groups or joins on this column
        ' compares full text, so two phrases that differ by one word fall into separate groups.
        sql = sql & vbCrLf & " , CodiceId"
        ' Four FormatoRif spellings occur: 'MMAAAA' (six characters), 'MM/AAAA' (seven, with a
        ' slash), 'NN/AAAA' and the empty string. They are stored exactly as written and are
        ' distinct strings, so a comparison against 'MM/AAAA' does not match a row holding
        ' 'MMAAAA'.
        sql = sql & vbCrLf & " , FormatoRif"
        ' Formato gets a single letter. Across the 220 tuples only 'D', 'R' and 'E' occur. Six
        ' rows have 'E' (AF, CF, AP-CP, DM10, P10, PXX), six have 'R' (CBS, ABS, DMRP, BLAA, BPCF,
        ' BLAS) and the other 208 have 'D'.
        sql = sql & vbCrLf & " , Formato"
        ' Only the first tuple starts without a comma, and every later one starts with " , ".
        ' Adding a row ahead of the first one means moving that comma, or the statement no longer
        ' parses.
        sql = sql & vbCrLf & ") VALUES "
        ' Text values use a backtick where an apostrophe belongs, as in dell`Artigianato further
        ' down. A plain single quote inside a value ends the SQL literal early and breaks the
        ' whole statement unless it is doubled. Each vbCrLf sits between tuples, never inside a
        ' quoted value. It changes no stored text and only puts one row per line in the logged
        ' command.
        sql = sql & vbCrLf & "  ('1AST', 'Ente di Assistenza Sanitaria Integrativa per i dipendenti delle aziende del commercio, del turismo e dei servizi', 'Matricola INPS (tipo 1)', 'MMAAAA', 'D')"
        ' An empty FormatoRif ('') stores an empty string, not NULL. The same holds for every
        ' other row below that uses ''.
        sql = sql & vbCrLf & " , ('CBS', 'Artigiani–Commercianti Condoni/Bonus Sanzioni', 'Codice INPS (tipo 1)', '', 'R')"
        ' ABS repeats CBS in every field except Causale. The dash in Artigiani–Commercianti is an
        ' en dash, a different character from the hyphen in descriptions such as the ACIM row, so
        ' a lookup by description must use the same character or it finds nothing.
        sql = sql & vbCrLf & " , ('ABS', 'Artigiani–Commercianti Condoni/Bonus Sanzioni', 'Codice INPS (tipo 1)', '', 'R')"
        ' AC and CC have the same description and identifier phrase as CBS and ABS but carry 'D'
        ' instead of 'R'. Among these four rows only Causale and Formato vary, so a filter on
        ' description alone returns all four.
        sql = sql & vbCrLf & " , ('AC', 'Artigiani–Commercianti Condoni/Bonus Sanzioni', 'Codice INPS (tipo 1)', '', 'D')"
        sql = sql & vbCrLf & " , ('CC', 'Artigiani–Commercianti Condoni/Bonus Sanzioni', 'Codice INPS (tipo 1)', '', 'D')"
        ' The description ends with a space before the closing quote, and that space is stored.
        ' Seven later descriptions also end in a space (EBI1, EBIG, EBNS, EFEI, HTL1, INVE, OPNC),
        ' so an exact comparison against trimmed text matches none of these eight rows.
        sql = sql & vbCrLf & " , ('ACIM', 'Datori di lavoro - anticipazione contributo di ingresso mobilità ', 'Matricola INPS (tipo 1)', 'MM/AAAA', 'D')"
        ' AF and CF are two-character codes, while others run to four or five characters. Code
        ' that pads or cuts Causale to a fixed width has to allow for both lengths.
        sql = sql & vbCrLf & " , ('AF', 'Artigiani e Commercianti - contributi sul minimale e correnti', 'Codice INPS (tipo 1)', 'MM/AAAA', 'E')"
        sql = sql & vbCrLf & " , ('CF', 'Artigiani e Commercianti - contributi sul minimale e correnti', 'Codice INPS (tipo 1)', 'MM/AAAA', 'E')"
        sql = sql & vbCrLf & " , ('ANBA', 'Ente Nazionale Bilaterale Lavoro Impresa e Agricoltura E.N.B.L.I.A.', 'Matricola INPS (tipo 1)', 'MMAAAA', 'D')"
        ' AP-CP is the only Causale with a hyphen and, at five characters, the longest. If the
        ' Causale column cannot hold it, the database rejects the whole INSERT and not just this
        ' row, so none of the 220 codes is stored.
        sql = sql & vbCrLf & " , ('AP-CP', 'Artigiani e Commercianti - contributi extra minimale e correnti', 'Codice INPS (tipo 1)', 'MM/AAAA', 'E')"
        sql = sql & vbCrLf & " , ('APMF', 'Gestione artigiani - Contributi a percentuale richiesti a seguito di accertamento fiscale', 'Codice fiscale persona fisica', 'MMAAAA', 'D')"
        sql = sql & vbCrLf & " , ('ART1', 'Fondo di Assistenza Sanitaria Integrativa per i Lavoratori dell`Artigianato-SAN.ARTI', 'Matricola INPS (tipo 1)', 'MM/AAAA', 'D')"
        sql = sql & vbCrLf & " , ('ASI1', 'ASICOOP - Fondo Assistenza Sanitaria Integrativa per i lavoratori di Cooperative', 'Matricola INPS (tipo 1)', 'MMAAAA', 'D')"
        sql = sql & vbCrLf & " , ('ASIM', 'Fondo ASIM - Ente di assistenza sanitaria integrativa per i dipendenti delle imprese esercenti servizi di pulizia e servizi integrati/multiservizi', 'Matricola INPS (tipo 1)', 'MMAAAA', 'D')"
        sql = sql & vbCrLf & " , ('ASPO', 'Cassa Portieri', 'Matricola INPS (tipo 1)', 'MMAAAA', 'D')"
        sql = sql & vbCrLf & " , ('ASS', 'Associati in partecipazione', 'Filiale azienda', 'MM/AAAA', 'D')"
        sql = sql & vbCrLf & " , ('ASS1', 'Fondo Integrativo del Servizio Sanitario Nazionale ASSICURMED', 'Matricola INPS (tipo 1)', 'MMAAAA', 'D')"
        sql = sql & vbCrLf & " , ('ASSP', 'Contributi di assistenza sanitaria supplementare', 'Matricola INPS (tipo 1)', 'MM/AAAA', 'D')"
        ' Two spaces sit between Intercategoriale and EBINT, and both are kept in the stored text.
        ' The same double spacing appears in other descriptions, such as those of EBAN, EBFC and
        ' FIPP, so a search that collapses spaces gives different results from an exact match.
        sql = sql & vbCrLf & " , ('BINT', 'Ente Bilaterale Intercategoriale  EBINT', 'Matricola INPS (tipo 1)', 'MMAAAA', 'D')"
        sql = sql & vbCrLf & " , ('CALL', 'Ente Bilaterale Nazionale dei Call Center ENBICALL', 'Matricola INPS (tipo 1)', 'MMAAAA', 'D')"
        sql = sql & vbCrLf & " , ('CCNL', 'Contributo di finanziamento dell`Ente Bilaterale della pesca (EBI PESCA)', 'Matricola INPS (tipo 1)', 'MM/AAAA', 'D')"
        sql = sql & vbCrLf & " , ('CIFE', 'Datori di lavoro - Contributi per il finanziamento dell`Ente Bilaterale Settore Privato- E.BI.NA.S.PRI', 'Matricola INPS (tipo 1)', 'MMAAAA', 'D')"
        ' The accented à and the en dash are non-ASCII, so the stored description equals this text
        ' only if the connection and the column carry those characters unchanged.
        sql = sql & vbCrLf & " , ('CLIS', 'Ente Nazionale Bilaterale Lavoro Impresa e Sanità – E.N.B.L.I.S.', 'Matricola INPS (tipo 1)', 'MMAAAA', 'D')"
        sql = sql & vbCrLf & " , ('CPMF', 'Gestione commercianti - Contributi a percentuale richiesti a seguito di accertamento fiscale', 'Codice fiscale persona fisica', 'MMAAAA', 'D')"
        sql = sql & vbCrLf & " , ('CUST', 'FONDO COASCO', 'Matricola INPS (tipo 1)', 'MMAAAA', 'D')"
        ' DLAA and DLAS share one description, and several later groups do the same, such as LAA,
        ' PCF, LAAP and PCFP. For such rows Causale is the only value that tells them apart.
        sql = sql & vbCrLf & " , ('DLAA', 'Agricoli', 'Codice INPS (tipo 2)', '', 'D')"
        sql = sql & vbCrLf & " , ('DLAS', 'Agricoli', 'Codice INPS (tipo 2)', '', 'D')"
        ' DM10 mixes letters and digits, as do 1AST, EB04 and TG15. Every Causale is written as a
        ' quoted string, so a code that looks partly numeric, such as P10, is stored and compared
        ' as text.
        sql = sql & vbCrLf & " , ('DM10', 'DM10 attivi, passivi, insoluti', 'Matricola INPS (tipo 1)', 'MM/AAAA', 'E')"
        ' DMC has an empty FormatoRif, while its neighbours DMDP, DMDD, DMRA and DMRP have
        ' 'MM/AAAA'. A shared prefix in the code therefore says nothing reliable about the period
        ' format.
        sql = sql & vbCrLf & " , ('DMC', 'Area DM - Condono', 'Matricola INPS (tipo 1)', '', 'D')"
        ' DMDP and the DMDD row after it have the same value in all four fields other than
        ' Causale, so they can be told apart only by code.
        sql = sql & vbCrLf & " , ('DMDP', 'Rate dilazioni previdenziali', 'Matricola INPS (tipo 1)', 'MM/AAAA', 'D')"
        sql = sql & vbCrLf & " , ('DMDD', 'Rate dilazioni previdenziali', 'Matricola INPS (tipo 1)', 'MM/AAAA', 'D')"
        sql = sql & vbCrLf & " , ('DMRA', 'DMRA rettificativi', 'Matricola INPS (tipo 1)', 'MM/AAAA', 'D')"
        sql = sql & vbCrLf & " , ('DMRP', 'Rettifiche da mod. DM10/2', 'Matricola INPS (tipo 1)', 'MM/AAAA', 'R')"
        ' The identifier phrase 'Lavoratore domestico' recurs on DOM3, POC, POS, POSI, COC, COS
        ' and COSI under unrelated descriptions. CodiceId does not stand in for the description.
        sql = sql & vbCrLf & " , ('DOM1', 'Datori di lavoro domestico', 'Lavoratore domestico', 'MM/AAAA', 'D')"
        sql = sql & vbCrLf & " , ('DOM2', 'Datori di lavoro domestico (condono Legge 140/1997)', 'Codice fiscale persona fisica', '', 'D')"
        sql = sql & vbCrLf & " , ('DOM3', 'Area lavoratori domestici - recupero crediti LD03', 'Lavoratore domestico', 'MMAAAA', 'D')"
        ' 'Non valorizzato' is a written phrase, not an empty value. DPPI, P10, PXX, P10R, PXXR
        ' and PSCO all carry it, so a check for a missing identifier type that tests only for
        ' empty or NULL finds none of these six rows.
        sql = sql & vbCrLf & " , ('DPPI', 'Gestione 10% professionisti - Rate ed interessi', 'Non valorizzato', 'MM/AAAA', 'D')"
        sql = sql & vbCrLf & " , ('DSOS', 'DM - calamità', 'Calamità', 'MMAAAA', 'D')"
        ' Angle brackets and the en dash need no escaping inside a quoted SQL literal and are
        ' stored as written.
        sql = sql & vbCrLf & " , ('EART', 'Ente Bilaterale Confimprese Italia – CSE dell`Artigianato in breve <EBICC ARTIGIANATO>', 'Matricola INPS (tipo 1)', 'MMAAAA', 'D')"
        sql = sql & vbCrLf & " , ('EB04', 'Ente Bilaterale Settore Privato (EBISEP)', 'Matricola INPS (tipo 1)', 'MMAAAA', 'D')"
        sql = sql & vbCrLf & " , ('EB16', 'Ente Nazionale Bilaterale Italiano ENBITAL', 'Matricola INPS (tipo 1)', 'MMAAAA', 'D')"
        sql = sql & vbCrLf & " , ('EBA1', 'Contributo di finanziamento dell`Ente Bilaterale dell`artigianato per la formazione e la sicurrezza EBAFOS', 'Matricola INPS (tipo 1)', 'MM/AAAA', 'D')"
        sql = sql & vbCrLf & " , ('EBAG', 'Ente Bilaterale Contrattuale Nazionale per l`Agricoltura e l`Agroalimentare – E.BI.AGRI.', 'Matricola INPS (tipo 1)', 'MMAAAA', 'D')"
        ' The comma after EBAIS is inside the quotes, so it belongs to the description. Only
        ' commas outside quotes separate values, and this tuple still holds exactly five values.
        sql = sql & vbCrLf & " , ('EBAI', 'Ente Bilaterale Artigianato Industria e Servizi EBAIS, Ente Bilaterale', 'Matricola INPS (tipo 1)', 'MMAAAA', 'D')"
        sql = sql & vbCrLf & " , ('EBAN', 'Ente Bilaterale Agricolo Nazionale  E.B.A.N.', 'Codice INPS (tipo 2)', 'MMAAAA', 'D')"
        sql = sql & vbCrLf & " , ('EBAP', 'Ente Bilaterale Autonomo Settore Privato – E.BI.A.S.P.', 'Matricola INPS (tipo 1)', 'MMAAAA', 'D')"
        sql = sql & vbCrLf & " , ('EBAR', 'Datori di lavoro - contributi per il finanziamento dell`Ente bilaterale EBAR', 'Matricola INPS (tipo 1)', 'MMAAAA', 'D')"
        sql = sql & vbCrLf & " , ('EBAS', 'EBAS – Ente Bilaterale Autoscuole e Studi', 'Matricola INPS (tipo 1)', 'MMAAAA', 'D')"
        sql = sql & vbCrLf & " , ('EBAT', 'Ente Bilaterale Nazionale per l`Artigianato e il Terziario - E.BI.N.AR.T.', 'Matricola INPS (tipo 1)', 'MMAAAA', 'D')"
        sql = sql & vbCrLf & " , ('EBC1', 'Ente Bilaterale EBILCOOP', 'Matricola INPS (tipo 1)', 'MMAAAA', 'D')"
        sql = sql & vbCrLf & " , ('EBCA', 'Ente Bilaterale CSE ANAI degli Studi Professionali Legali - EBICA STUDI LEGALI', 'Matricola INPS (tipo 1)', 'MMAAAA', 'D')"
        sql = sql & vbCrLf & " , ('EBCD', 'E.BI.N.CONF. - Ente Bilaterale Nazionale Confederale', 'Matricola INPS (tipo 1)', 'MMAAAA', 'D')"
        sql = sql & vbCrLf & " , ('EBCE', 'Finanziamento Enti Bilaterali CED', 'Matricola INPS (tipo 1)', 'MMAAAA', 'D')"
        sql = sql & vbCrLf & " , ('EBCM', 'Contributi dovuti dai datori di lavoro per finanziamento di Enti Bilaterali (Commercio, Turismo)', 'Matricola INPS (tipo 1)', 'MMAAAA', 'D')"
        ' EBTU copies EBCM field for field except Causale. The comma inside the parentheses is
        ' part of the description text.
        sql = sql & vbCrLf & " , ('EBTU', 'Contributi dovuti dai datori di lavoro per finanziamento di Enti Bilaterali (Commercio, Turismo)', 'Matricola INPS (tipo 1)', 'MMAAAA', 'D')"
        sql = sql & vbCrLf & " , ('EBCO', 'Ente Bilaterale Confederale E.BI.CONF.', 'Matricola INPS (tipo 1)', 'MMAAAA', 'D')"
        sql = sql & vbCrLf & " , ('EBCT', 'Ente Bilaterale Contrattuale Nazionale per il Turismo E.BI.TUR.', 'Matricola INPS (tipo 1)', 'MMAAAA', 'D')"
        ' The text <EBSA> is part of this row's description, not the EBSA row's code. A
        ' description search for EBSA returns this EBFC row, while the row whose Causale is EBSA
        ' has a description that does not contain that string.
        sql = sql & vbCrLf & " , ('EBFC', 'Ente Bilaterale Nazionale Sicurezza Antincendio, Installazione, Manutenzione, Progettazione e Formazione  <EBSA>', 'Matricola INPS (tipo 1)', 'MMAAAA', 'D')"
        sql = sql & vbCrLf & " , ('EBG1', 'E.BI.GEN. – UGL/CONFIMEA Ente Bilaterale Generale', 'Matricola INPS (tipo 1)', 'MMAAAA', 'D')"
        sql = sql & vbCrLf & " , ('EBG9', 'Ente Bilaterale Generale EN.BIL.GEN. Ente Bilaterale nazionale', 'Matricola INPS (tipo 1)', 'MMAAAA', 'D')"
        sql = sql & vbCrLf & " , ('EBI1', 'Ente Bilaterale Piccole Imprese e Cooperative in breve E.BI.P.I.C. ', 'Matricola INPS (tipo 1)', 'MMAAAA', 'D')"
        sql = sql & vbCrLf & " , ('EBI7', 'E.B.I. Ente Bilaterale Italia', 'Matricola INPS (tipo 1)', 'MMAAAA', 'D')"
        sql = sql & vbCrLf & " , ('EBIC', 'EBICOST - Ente Bilaterale Commercio Servizi Turismo', 'Matricola INPS (tipo 1)', 'MMAAAA', 'D')"
        sql = sql & vbCrLf & " , ('EBIF', 'Ente Bilaterale per la Formazione Professionalizzante in Artigianato, Agricoltura, Costruzioni, Industria, Servizi e delle Attività socio Educative EBIFORM', 'Matricola INPS (tipo 1)', 'MMAAAA', 'D')"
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
        ' At over 170 characters this is the longest description in the list, and EBIF's runs past
        ' 150. TipoSoggetto must hold at least that many characters, or the whole statement fails.
        sql = sql & vbCrLf & " , ('EDFO', 'Ente Paritetico nazionale per la formazione professionale e la tutela della salute e della sicurezza nei luoghi di lavoro nel settore dell`edilizia e affini  EDILFORMA ITALIA', 'Matricola INPS (tipo 1)', 'MMAAAA', 'D')"
        sql = sql & vbCrLf & " , ('EFEI', 'Ente Formazione Edile Italia in breve <E.F.E.I> Ente Bilaterale Nazionale ', 'Matricola INPS (tipo 1)', 'MMAAAA', 'D')"
        sql = sql & vbCrLf & " , ('EGB1', 'Ente Generale Bilaterale EN.GE.B.', 'Matricola INPS (tipo 1)', 'MMAAAA', 'D')"
        sql = sql & vbCrLf & " , ('EILA', 'Ente Bilaterale per le Imprese e i Lavoratori Autonomi EBILA', 'Matricola INPS (tipo 1)', 'MMAAAA', 'D')"
        sql = sql & vbCrLf & " , ('ELAV', 'E.LAV. - Ente Bilaterale dei Lavoratori', 'Matricola INPS (tipo 1)', 'MMAAAA', 'D')"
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
        ' 'NN/AAAA' appears in exactly five rows: LAA, PCF, LAAP, PCFP and PCFS. Every other
        ' non-empty FormatoRif begins with MM, so code that recognises only the MM forms has no
        ' match for these five.
        sql = sql & vbCrLf & " , ('LAA', 'Lavoratori autonomi agricoli e PC/CF', 'Codice INPS (tipo 2)', 'NN/AAAA', 'D')"
        sql = sql & vbCrLf & " , ('PCF', 'Lavoratori autonomi agricoli e PC/CF', 'Codice INPS (tipo 2)', 'NN/AAAA', 'D')"
        sql = sql & vbCrLf & " , ('LAAP', 'Lavoratori autonomi agricoli e PC/CF', 'Codice INPS (tipo 2)', 'NN/AAAA', 'D')"
        sql = sql & vbCrLf & " , ('PCFP', 'Lavoratori autonomi agricoli e PC/CF', 'Codice INPS (tipo 2)', 'NN/AAAA', 'D')"
        ' LAS, LASP and LASS have three different descriptions. LASP's description is a prefix of
        ' LASS's, so a prefix search on LASP's text also returns LASS.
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
        ' P10 and PXX are 'E' rows with a short description. P10R and PXXR below have a longer
        ' description and 'D', so in these two pairs the added R comes with a different
        ' description and a different kind.
        sql = sql & vbCrLf & " , ('P10', 'Gestione Professionisti', 'Non valorizzato', 'MM/AAAA', 'E')"
        sql = sql & vbCrLf & " , ('PXX', 'Gestione Professionisti', 'Non valorizzato', 'MM/AAAA', 'E')"
        sql = sql & vbCrLf & " , ('P10R', 'Gestione Professionisti - Rate e interessi', 'Non valorizzato', 'MM/AAAA', 'D')"
        sql = sql & vbCrLf & " , ('PXXR', 'Gestione Professionisti - Rate e interessi', 'Non valorizzato', 'MM/AAAA', 'D')"
        sql = sql & vbCrLf & " , ('PANE', 'Contributo di finanziamento dell`Ente Bilaterale nazionale della panificazione e attività affini EBIPAN', 'Matricola INPS (tipo 1)', 'MM/AAAA', 'D')"
        ' This CodiceId is one whole phrase that happens to contain the word Blank. It is stored
        ' as text and is not an empty value. It differs from the 'Codice fiscale persona fisica'
        ' phrase used by APMF and others, so grouping by CodiceId leaves PCAS on its own.
        sql = sql & vbCrLf & " , ('PCAS', 'Versamenti al fondo pensioni casalinghe', 'Codice fiscale persona fisica Oppure Blank', 'MMAAAA', 'D')"
        sql = sql & vbCrLf & " , ('PCFS', 'PC/CF - contributi pregressi SSN', 'Codice INPS (tipo 2)', 'NN/AAAA', 'D')"
        ' PESC pairs the Matricola wording with '(tipo 2)', a combination no other row uses. Every
        ' other '(tipo 2)' row uses the Codice wording, so PESC forms a group of its own when rows
        ' are grouped by CodiceId.
        sql = sql & vbCrLf & " , ('PESC', 'Pescatori autonomi', 'Matricola INPS (tipo 2)', 'MM/AAAA', 'D')"
        sql = sql & vbCrLf & " , ('PFAC', 'CONTRIBUTI ARTIGIANI – Definizione agevolata dei processi verbali di constatazione – art. 1 del DL n. 119/2018', 'Codice fiscale persona fisica', 'MMAAAA', 'D')"
        sql = sql & vbCrLf & " , ('PFCP', 'CONTRIBUTI COMMERCIANTI – Definizione agevolata dei processi verbali di constatazione – art. 1 del DL n. 119/2018', 'Codice fiscale persona fisica', 'MMAAAA', 'D')"
        sql = sql & vbCrLf & " , ('PFLP', 'CONTRIBUTI LIBERI PROFESSIONISTI – Definizione agevolata dei processi verbali di constatazione – art. 1 del DL n. 119/2018', 'Codice fiscale persona fisica', 'MMAAAA', 'D')"
        ' POC, POS and POSI repeat P10R's description but not its other fields. They have
        ' 'Lavoratore domestico' and 'MMAAAA', where P10R has 'Non valorizzato' and 'MM/AAAA', so
        ' the same description does not imply the same identifier or period format.
        sql = sql & vbCrLf & " , ('POC', 'Gestione Professionisti - Rate e interessi', 'Lavoratore domestico', 'MMAAAA', 'D')"
        sql = sql & vbCrLf & " , ('POS', 'Gestione Professionisti - Rate e interessi', 'Lavoratore domestico', 'MMAAAA', 'D')"
        sql = sql & vbCrLf & " , ('POSI', 'Gestione Professionisti - Rate e interessi', 'Lavoratore domestico', 'MMAAAA', 'D')"
        sql = sql & vbCrLf & " , ('PORT', 'Finanziamento Enti Bilaterali Portieri', 'Matricola INPS (tipo 1)', 'MMAAAA', 'D')"
        sql = sql & vbCrLf & " , ('PRCA', 'Aziende DM -Dilazione on line', 'Matricola INPS (tipo 1)', 'MM/AAAA', 'D')"
        sql = sql & vbCrLf & " , ('PSCO', 'Versamenti al fondo pensioni casalinghe - aziende convenzionate', 'Non valorizzato', 'MM/AAAA', 'D')"
        sql = sql & vbCrLf & " , ('PULI', 'FONDO COASCO ADDETTI ALLE PULIZIE', 'Matricola INPS (tipo 1)', 'MMAAAA', 'D')"
        sql = sql & vbCrLf & " , ('QUAS', 'Cassa assistenza sanitaria quadri - QUAS', 'Matricola INPS (tipo 1)', 'MMAAAA', 'D')"
        sql = sql & vbCrLf & " , ('RC01', 'Crediti previdenziali', 'Matricola INPS (tipo 1)', 'MM/AAAA', 'D')"
        ' RCAD and RCSO are the only rows whose CodiceId is the 'Codice univoco di identificazione
        ' del pagamento' phrase, and both pair it with 'MMAAAA'.
        sql = sql & vbCrLf & " , ('RCAD', 'Recupero Contributo Addizionale CIG', 'Codice univoco di identificazione del pagamento', 'MMAAAA', 'D')"
        ' RCFL is one of 34 rows with an empty FormatoRif: CBS, ABS, AC, CC, DLAA, DLAS, DMC,
        ' DOM2, RCFL, UNSI, the 21 regional rows and BLAA, BPCF, BLAS. For these rows no period
        ' pattern is stored.
        sql = sql & vbCrLf & " , ('RCFL', 'Recupero sgravi CFL UE', 'Matricola INPS (tipo 1)', '', 'D')"
        sql = sql & vbCrLf & " , ('RCSO', 'Contribuzione addizionale e straordinaria di finanziamento delle prestazioni erogate dai Fondi di solidarietà', 'Codice univoco di identificazione del pagamento', 'MMAAAA', 'D')"
        ' RPCF and the five rows after it share one description, one identifier phrase, 'MM/AAAA'
        ' and 'D', so only Causale separates these six.
        sql = sql & vbCrLf & " , ('RPCF', 'Lavoratori agricoli e PC/CF- versamenti IVS', 'Codice INPS (tipo 2)', 'MM/AAAA', 'D')"
        sql = sql & vbCrLf & " , ('KLAA', 'Lavoratori agricoli e PC/CF- versamenti IVS', 'Codice INPS (tipo 2)', 'MM/AAAA', 'D')"
        sql = sql & vbCrLf & " , ('KPCF', 'Lavoratori agricoli e PC/CF- versamenti IVS', 'Codice INPS (tipo 2)', 'MM/AAAA', 'D')"
        sql = sql & vbCrLf & " , ('KLAS', 'Lavoratori agricoli e PC/CF- versamenti IVS', 'Codice INPS (tipo 2)', 'MM/AAAA', 'D')"
        sql = sql & vbCrLf & " , ('RLAA', 'Lavoratori agricoli e PC/CF- versamenti IVS', 'Codice INPS (tipo 2)', 'MM/AAAA', 'D')"
        sql = sql & vbCrLf & " , ('RLAS', 'Lavoratori agricoli e PC/CF- versamenti IVS', 'Codice INPS (tipo 2)', 'MM/AAAA', 'D')"
        ' The '(tipo 3)' identifier phrase appears on exactly four rows, RSCT, RSLE, VMCS and
        ' VMCF, all with 'MMAAAA'.
        sql = sql & vbCrLf & " , ('RSCT', 'Recupero spese CTU', 'Codice INPS (tipo 3)', 'MMAAAA', 'D')"
        sql = sql & vbCrLf & " , ('RSLE', 'Recupero spese legali', 'Codice INPS (tipo 3)', 'MMAAAA', 'D')"
        sql = sql & vbCrLf & " , ('SADP', 'Sanzione amministrativa per incremento addizionale passeggeri – omessa comunicazione', 'Matricola INPS (tipo 1)', 'MM/AAAA', 'D')"
        sql = sql & vbCrLf & " , ('SSDP', 'Recupero crediti sanitari', 'Matricola INPS (tipo 1)', 'MM/AAAA', 'D')"
        sql = sql & vbCrLf & " , ('SSDD', 'Recupero crediti sanitari', 'Matricola INPS (tipo 1)', 'MM/AAAA', 'D')"
        sql = sql & vbCrLf & " , ('TCEB', 'Enti Bilaterali per il Terziario', 'Matricola INPS (tipo 1)', 'MMAAAA', 'D')"
        sql = sql & vbCrLf & " , ('TG15', 'Ente Nazionale Bilaterale per la Formazione E.N.Bi.Form.', 'Matricola INPS (tipo 1)', 'MMAAAA', 'D')"
        sql = sql & vbCrLf & " , ('TUEB', 'Finanziamento Enti Bilaterali Turismo', 'Matricola INPS (tipo 1)', 'MMAAAA', 'D')"
        sql = sql & vbCrLf & " , ('UNSI', 'Unione Nazionale Sindacale Imprenditori e Coltivatori', 'Matricola INPS (tipo 1)', '', 'D')"
        ' The twenty-one regional rows from VAL to BOL carry the same description, identifier
        ' type, empty FormatoRif and kind. Only Causale differs between them.
        sql = sql & vbCrLf & " , ('VAL', 'Crediti Servizio Sanitario Nazionale regione xxx', 'Matricola INPS (tipo 1)', '', 'D')"
        ' The description ends in the literal text xxx, and nothing here puts a region name in its
        ' place, so all 21 regional rows store the same string. Their count matches the 21 rows
        ' written to F24_Regioni, but these three-letter codes are plain text and nothing in this
        ' statement ties them to an IdReg value.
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
        sql = sql & vbCrLf & " , ('BOL', 'Crediti Servizio Sanitario Nazionale regione xxx', 'Matricola INPS (tipo 1)', '', 'D')"
        ' After the regional block the list turns to other codes such as VITA, VMCS and COC, so
        ' insertion order is not alphabetical. A reader that needs sorted codes must ask for an
        ' order in its query.
        sql = sql & vbCrLf & " , ('VITA', 'Datori di lavoro - Contributi per il finanziamento ente bilaterale settore industria alimentare', 'Matricola INPS (tipo 1)', 'MMAAAA', 'D')"
        sql = sql & vbCrLf & " , ('VMCS', 'Rimborsi visite mediche di controllo', 'Codice INPS (tipo 3)', 'MMAAAA', 'D')"
        sql = sql & vbCrLf & " , ('VMCF', 'Rimborsi visite mediche di controllo', 'Codice INPS (tipo 3)', 'MMAAAA', 'D')"
        ' COC, COS and COSI share one description, and CXX and C10 below share another. The two
        ' descriptions are different strings, and the groups also differ in CodiceId and
        ' FormatoRif, so matching one group's description misses the other group.
        sql = sql & vbCrLf & " , ('COC', 'Gestione commitenti - recupero crediti, sanzioni, interessi', 'Lavoratore domestico', 'MMAAAA', 'D')"
        sql = sql & vbCrLf & " , ('COS', 'Gestione commitenti - recupero crediti, sanzioni, interessi', 'Lavoratore domestico', 'MMAAAA', 'D')"
        sql = sql & vbCrLf & " , ('COSI', 'Gestione commitenti - recupero crediti, sanzioni, interessi', 'Lavoratore domestico', 'MMAAAA', 'D')"
        sql = sql & vbCrLf & " , ('CXX', 'Gestione Committenti', 'Filiale azienda', 'MM/AAAA', 'D')"
        sql = sql & vbCrLf & " , ('C10', 'Gestione Committenti', 'Filiale azienda', 'MM/AAAA', 'D')"
        ' BLAA, BPCF and BLAS have the same description, identifier phrase and empty FormatoRif as
        ' DLAA and DLAS but carry 'R'. Apart from Causale, Formato is the only field that tells
        ' the B rows from the D rows.
        sql = sql & vbCrLf & " , ('BLAA', 'Agricoli', 'Codice INPS (tipo 2)', '', 'R')"
        sql = sql & vbCrLf & " , ('BPCF', 'Agricoli', 'Codice INPS (tipo 2)', '', 'R')"
        sql = sql & vbCrLf & " , ('BLAS', 'Agricoli', 'Codice INPS (tipo 2)', '', 'R')"

        ' The groups after the blank lines follow the same five-value layout. Row position has no
        ' effect on what is stored, so a new code can go anywhere after the first tuple as long as
        ' it starts with " , ".
        sql = sql & vbCrLf & " , ('APR', 'Artigiani e Commercianti - contributi extra minimale e correnti', 'Codice INPS (tipo 1)', 'MM/AAAA', 'D')"
        ' APR, API, CPI and CPR copy AP-CP's description and identifier phrase but carry 'D' where
        ' AP-CP carries 'E'. A lookup by this description returns five rows with two different
        ' kinds.
        sql = sql & vbCrLf & " , ('API', 'Artigiani e Commercianti - contributi extra minimale e correnti', 'Codice INPS (tipo 1)', 'MM/AAAA', 'D')"
        sql = sql & vbCrLf & " , ('CPI', 'Artigiani e Commercianti - contributi extra minimale e correnti', 'Codice INPS (tipo 1)', 'MM/AAAA', 'D')"
        sql = sql & vbCrLf & " , ('CPR', 'Artigiani e Commercianti - contributi extra minimale e correnti', 'Codice INPS (tipo 1)', 'MM/AAAA', 'D')"

        ' AFP, CFP, APP and CPP are identical in every field except Causale. Their description is
        ' different from the one used by AF and CF, even though the codes share letters.
        sql = sql & vbCrLf & " , ('AFP', 'Artigiani e Commercianti - contributi anni pregressi', 'Codice INPS (tipo 1)', 'MM/AAAA', 'D')"
        sql = sql & vbCrLf & " , ('CFP', 'Artigiani e Commercianti - contributi anni pregressi', 'Codice INPS (tipo 1)', 'MM/AAAA', 'D')"
        sql = sql & vbCrLf & " , ('APP', 'Artigiani e Commercianti - contributi anni pregressi', 'Codice INPS (tipo 1)', 'MM/AAAA', 'D')"
        sql = sql & vbCrLf & " , ('CPP', 'Artigiani e Commercianti - contributi anni pregressi', 'Codice INPS (tipo 1)', 'MM/AAAA', 'D')"

        ' These eight rows and the six after the next blank line share the same four values other
        ' than Causale. In all, 14 rows carry the 'recupero' description with 'MM/AAAA' and 'D',
        ' and AR and CR are among the two-character codes.
        sql = sql & vbCrLf & " , ('AD', 'Artigiani e Commercianti - recupero', 'Codice INPS (tipo 1)', 'MM/AAAA', 'D')"
        sql = sql & vbCrLf & " , ('AR', 'Artigiani e Commercianti - recupero', 'Codice INPS (tipo 1)', 'MM/AAAA', 'D')"
        sql = sql & vbCrLf & " , ('ARI', 'Artigiani e Commercianti - recupero', 'Codice INPS (tipo 1)', 'MM/AAAA', 'D')"
        sql = sql & vbCrLf & " , ('ARM', 'Artigiani e Commercianti - recupero', 'Codice INPS (tipo 1)', 'MM/AAAA', 'D')"
        sql = sql & vbCrLf & " , ('CD', 'Artigiani e Commercianti - recupero', 'Codice INPS (tipo 1)', 'MM/AAAA', 'D')"
        sql = sql & vbCrLf & " , ('CR', 'Artigiani e Commercianti - recupero', 'Codice INPS (tipo 1)', 'MM/AAAA', 'D')"
        sql = sql & vbCrLf & " , ('CRI', 'Artigiani e Commercianti - recupero', 'Codice INPS (tipo 1)', 'MM/AAAA', 'D')"
        sql = sql & vbCrLf & " , ('CRM', 'Artigiani e Commercianti - recupero', 'Codice INPS (tipo 1)', 'MM/AAAA', 'D')"

        ' These codes add a trailing N to AR, ARI, ARM, CR, CRI and CRM. No stored field other
        ' than Causale tells them apart from those six.
        sql = sql & vbCrLf & " , ('ARN', 'Artigiani e Commercianti - recupero', 'Codice INPS (tipo 1)', 'MM/AAAA', 'D')"
        sql = sql & vbCrLf & " , ('ARIN', 'Artigiani e Commercianti - recupero', 'Codice INPS (tipo 1)', 'MM/AAAA', 'D')"
        sql = sql & vbCrLf & " , ('ARMN', 'Artigiani e Commercianti - recupero', 'Codice INPS (tipo 1)', 'MM/AAAA', 'D')"
        sql = sql & vbCrLf & " , ('CRN', 'Artigiani e Commercianti - recupero', 'Codice INPS (tipo 1)', 'MM/AAAA', 'D')"
        sql = sql & vbCrLf & " , ('CRIN', 'Artigiani e Commercianti - recupero', 'Codice INPS (tipo 1)', 'MM/AAAA', 'D')"
        sql = sql & vbCrLf & " , ('CRMN', 'Artigiani e Commercianti - recupero', 'Codice INPS (tipo 1)', 'MM/AAAA', 'D')"

        ' Sends all 220 tuples in a single call: 198 in the main block plus 4, 4, 8 and 6 in the
        ' trailing groups. If the database rejects the statement, the call raises and control
        ' moves to Errore.
        cn.Execute(sql)
        ' Returning here on success keeps control from falling into Errore, which would log a
        ' command that had already run.
        Exit Sub
' Control reaches this label only through On Error GoTo. When cn.Execute is the line that failed,
' sql holds the full statement, because every append runs before it and nothing changes sql
' afterwards. The handler records that text but not Err.Number or Err.Description, and Resume Next
' then clears the error, so this method keeps no record of the failure's cause.
Errore:
        ' Writes the full statement text held in sql, so the exact command that was sent can be
        ' examined. An error raised inside SalvaInTxtComando is not caught by this handler and
        ' reaches the caller.
        SalvaInTxtComando(sql)
        ' Resume Next continues at the line after the one that failed. When cn.Execute fails that
        ' line is Exit Sub, so the method returns normally and the caller cannot tell the insert
        ' did not happen.
        Resume Next

    End Sub


End Module
