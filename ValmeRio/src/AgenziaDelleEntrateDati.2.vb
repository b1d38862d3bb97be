' Seeds the F24_TabVersamenti table with a fixed catalogue of payment codes. Each row pairs a
' four-character code with a type string, two 0/1 flags, an identification label, an AnnoMax flag
' and a description. CaricaTabellaVersamenti builds all rows into the shared sql variable as one
' multi-row INSERT and passes that single string to cn.Execute. On any runtime error it hands the
' same text to ModuliUniversali.SalvaInTxtComando and returns without raising. sql is not declared
' here, so whatever it held before is replaced, and after the call it still holds the full
' statement.
Partial Module AgenziaDelleEntrateDati


    ''' <summary>
    ''' Builds and runs one INSERT holding 198 rows, so the whole catalogue goes to the table in a
    ''' single statement rather than one call per code. The procedure takes no input and only
    ''' appends: it neither clears F24_TabVersamenti nor checks which codes are already there.
    ''' Calling it against a table that already holds these codes inserts them again or fails,
    ''' depending on how the table is keyed. Callers get no return value and no error, because
    ''' failures are absorbed by the handler at Errore.
    ''' </summary>
    Sub CaricaTabellaVersamenti()

        ' Any runtime error from here on, including one raised by cn.Execute, jumps to the Errore
        ' label instead of reaching the caller. Together with Resume Next there, this means the
        ' caller cannot tell a successful load from a failed one by exceptions. Only the text
        ' passed to SalvaInTxtComando records that something went wrong.
        On Error GoTo Errore

        ' This is a plain assignment, not a concatenation, so it discards whatever an earlier
        ' routine left in the shared sql variable and the statement never inherits leftover text.
        ' Every later line appends with sql & vbCrLf, so the finished string is the column list
        ' followed by one row per line. The vbCrLf separators are only whitespace to SQL, but they
        ' keep the text readable if the error handler passes it on.
        sql = "INSERT INTO F24_TabVersamenti ("
        ' Values are matched to these columns by position, not by name: each tuple below supplies
        ' its eight values in the order these lines list the columns. Inserting, removing or
        ' swapping a column here needs the same change in all 198 tuples. Otherwise values land in
        ' the wrong columns, or the counts stop matching and the statement fails.
        sql = sql & vbCrLf & " Tributo "
        sql = sql & vbCrLf & ", TipoTributo"
        ' Every row below supplies the same literal 'AAAA' here, so in the data this procedure
        ' loads, this column does not distinguish one code from another.
        sql = sql & vbCrLf & ", AnnoRif"
        ' CodUff_SiNo and CodAtto_SiNo get 0 or 1 in each row. Across all rows, the only
        ' combinations used are 0/0, 1/1 and 1/0; no row sets CodAtto_SiNo to 1 while CodUff_SiNo
        ' is 0. For example, '1500' has 0,0, '7497' has 1,1 and '8082' has 1,0. A new row that
        ' keeps to these three combinations matches the pattern already loaded.
        sql = sql & vbCrLf & ", CodUff_SiNo "
        sql = sql & vbCrLf & ", CodAtto_SiNo "
        ' ELEMENTI_IDENTIFICATIVI holds a label made of a digit, a space and a word, such as '1
        ' Obbligatorio', '2 Facoltativo', '3 Non compilare', '4 ID Telematico' or '6 ID
        ' Concessione Demaniale'. Because the digit comes first, sorting or comparing on this
        ' column orders rows by that digit before the wording. New rows should reuse one of these
        ' exact strings, spacing and capitals included, since the text is stored as written.
        sql = sql & vbCrLf & ", ELEMENTI_IDENTIFICATIVI "
        ' AnnoMax is 1 in only seven rows, '1501' to '1504' and '3364' to '3366'; every other row
        ' stores 0. Those seven rows carry both '4 ID Telematico' and '1 Obbligatorio' labels, so
        ' this flag does not follow from the ELEMENTI_IDENTIFICATIVI value.
        sql = sql & vbCrLf & ", AnnoMax "
        sql = sql & vbCrLf & ", Descrizione"
        ' VALUES appears once. The first tuple after it has no leading comma, and every later
        ' tuple starts with ', (' so the list stays a valid comma-separated sequence. Moving a row
        ' into first place, or adding one before it, means moving the comma as well. Otherwise the
        ' list starts with ', (' or joins two tuples without a separator, and the statement fails.
        sql = sql & vbCrLf & ") VALUES "
        ' Traced by position against the column list, this row stores Tributo '1500', TipoTributo
        ' 'Erario', AnnoRif 'AAAA', CodUff_SiNo 0, CodAtto_SiNo 0, ELEMENTI_IDENTIFICATIVI '3 Non
        ' compilare', AnnoMax 0 and then the description. Like every literal here, the
        ' description, long dash included, is appended exactly as typed; this code applies no
        ' conversion to it.
        sql = sql & vbCrLf & "('1500','Erario','AAAA',0,0,'3 Non compilare', 0, 'LOCAZIONE E AFFITTO DI BENI IMMOBILI – IMPOSTA DI REGISTRO PER PRIMA REGISTRAZIONE')" 'CODICE AGGIUNTO IN ADE
        ' This row differs from '1500' in two places: the label is '4 ID Telematico' and AnnoMax
        ' is 1. Rows '1502' to '1504' share the same pair, while '1509' to '1511' keep '4 ID
        ' Telematico' but set AnnoMax to 0.
        sql = sql & vbCrLf & ", ('1501','Erario','AAAA',0,0,'4 ID Telematico', 1, 'LOCAZIONE E AFFITTO DI BENI IMMOBILI – IMPOSTA DI REGISTRO PER ANNUALITÀ SUCCESSIVE')" 'CODICE AGGIUNTO IN ADE
        sql = sql & vbCrLf & ", ('1502','Erario','AAAA',0,0,'4 ID Telematico', 1, 'LOCAZIONE E AFFITTO DI BENI IMMOBILI – IMPOSTA DI REGISTRO PER CESSIONI DEL CONTRATTO')" 'CODICE AGGIUNTO IN ADE
        sql = sql & vbCrLf & ", ('1503','Erario','AAAA',0,0,'4 ID Telematico', 1, 'LOCAZIONE E AFFITTO DI BENI IMMOBILI – IMPOSTA DI REGISTRO PER RISOLUZIONI DEL CONTRATTO')" 'CODICE AGGIUNTO IN ADE
        sql = sql & vbCrLf & ", ('1504','Erario','AAAA',0,0,'4 ID Telematico', 1, 'LOCAZIONE E AFFITTO DI BENI IMMOBILI – IMPOSTA DI REGISTRO PER PROROGHE DEL CONTRATTO')" 'CODICE AGGIUNTO IN ADE
        ' '1505' and '1506' are the only rows in the 1500 block labelled '2 Facoltativo'. The rest
        ' of that block is split between '3 Non compilare' ('1500', '1507', '1508') and '4 ID
        ' Telematico' ('1501' to '1504', '1509' to '1511').
        sql = sql & vbCrLf & ", ('1505','Erario','AAAA',0,0,'2 Facoltativo', 0, 'LOCAZIONE E AFFITTO DI BENI IMMOBILI - IMPOSTA DI BOLLO')" 'CODICE AGGIUNTO IN ADE
        sql = sql & vbCrLf & ", ('1506','Erario','AAAA',0,0,'2 Facoltativo', 0, 'LOCAZIONE E AFFITTO DI BENI IMMOBILI - TRIBUTI SPECIALI E COMPENSI')" 'CODICE AGGIUNTO IN ADE
        sql = sql & vbCrLf & ", ('1507','Erario','AAAA',0,0,'3 Non compilare', 0, 'LOCAZIONE E AFFITTO DI BENI IMMOBILI - SANZIONI DA RAVVEDIMENTO PER TARDIVA PRIMA REGISTRAZIONE')" 'CODICE AGGIUNTO IN ADE
        sql = sql & vbCrLf & ", ('1508','Erario','AAAA',0,0,'3 Non compilare', 0, 'LOCAZIONE E AFFITTO DI BENI IMMOBILI – INTERESSI DA RAVVEDIMENTO PER TARDIVA PRIMA REGISTRAZIONE')" 'CODICE AGGIUNTO IN ADE
        sql = sql & vbCrLf & ", ('1509','Erario','AAAA',0,0,'4 ID Telematico', 0, 'LOCAZIONE E AFFITTO DI BENI IMMOBILI - SANZIONI DA RAVVEDIMENTO PER TARDIVO VERSAMENTO DI ANNUALITÀ E ADEMPIMENTI SUCCESSIVI')" 'CODICE AGGIUNTO IN ADE
        sql = sql & vbCrLf & ", ('1510','Erario','AAAA',0,0,'4 ID Telematico', 0, 'LOCAZIONE E AFFITTO DI BENI IMMOBILI – INTERESSI DA RAVVEDIMENTO PER TARDIVO VERSAMENTO DI ANNUALITÀ E ADEMPIMENTI SUCCESSIVI')" 'CODICE AGGIUNTO IN ADE
        sql = sql & vbCrLf & ", ('1511','Erario','AAAA',0,0,'4 ID Telematico', 0, 'LOCAZIONE E AFFITTO DI BENI IMMOBILI - SANZIONE PER MANCATA COMUNICAZIONE DI PROROGA O RISOLUZIONE DEL CONTRATTO SOGGETTO A CEDOLARE SECCA')" 'CODICE AGGIUNTO IN ADE
        ' Codes are not purely numeric: '171S' and '171T' end in letters, and later rows use codes
        ' such as 'A100', 'BD01' and 'GA0S'. Because every tuple writes Tributo as a quoted
        ' string, these sit in the same column as numeric-looking codes like '1500'. Converting
        ' Tributo to a number would fail on these rows. Each code appears only once in this list,
        ' and nothing here checks for repeats when a row is added.
        sql = sql & vbCrLf & ", ('171S','Erario','AAAA',0,0,'3 Non compilare', 0, 'RIVERSAMENTO DA PARTE DEGLI INTERMEDIARI DELLE SOMME RISCOSSE NEL TERRITORIO DELLA REGIONE SICILIANA A TITOLO DI CONTRIBUTO UNIFICATO PER IL PROCESSO TRIBUTARIO E DEI RELATIVI INTERESSI')" 'CODICE AGGIUNTO IN ADE
        sql = sql & vbCrLf & ", ('171T','Erario','AAAA',0,0,'3 Non compilare', 0, 'RIVERSAMENTO DA PARTE DEGLI INTERMEDIARI DELLE SOMME RISCOSSE NEL RESTANTE TERRITORIO NAZIONALE A TITOLO DI CONTRIBUTO UNIFICATO PER IL PROCESSO TRIBUTARIO E DEI RELATIVI INTERESSI')" 'CODICE AGGIUNTO IN ADE
        ' Inside a single-quoted SQL literal, a plain apostrophe would end the string early and
        ' break the whole INSERT. This description therefore writes the apostrophe as a backtick,
        ' as in DELL`IRPEF and ATTIVITA`. Other rows use the typographic ’ or leave the apostrophe
        ' out. Any new description containing a straight apostrophe must double it ('') or use one
        ' of these substitutes.
        sql = sql & vbCrLf & ", ('1853','Erario','AAAA',0,0,'1 Obbligatorio', 0, 'IMPOSTA SOSTITUTIVA DELL`IRPEF E DELLE RELATIVE  ADDIZIONALI - ATTIVITA` DI RACCOLTA PRODOTTI SELVATICI NON LEGNOSI DI CUI ALLA CLASSE ATECO 02.30 E DELLE PIANTE OFFICINALI SPONTANEE - ART. 1, COMMA 692, DELLA LEGGE 30/12/2018, N. 145')" 'CODICE AGGIUNTO IN ADE
        ' Here the apostrophe is left out rather than replaced, giving LADESIONE and ALLART, and
        ' the text is stored in exactly that form; '1861' follows the same pattern.
        sql = sql & vbCrLf & ", ('1860','Erario','AAAA',0,0,'2 Facoltativo', 0, 'IMPORTO DOVUTO (10 PER CENTO) PER LADESIONE AL REGIME AGEVOLATO DI CUI ALLART. 5, CO. 2-BIS, LETT. A), DEL DL N. 34 DEL 2019')" 'CODICE AGGIUNTO IN ADE
        sql = sql & vbCrLf & ", ('1861','Erario','AAAA',0,0,'2 Facoltativo', 0, 'IMPORTO DOVUTO (5 PER CENTO) PER LADESIONE AL REGIME AGEVOLATO DI CUI ALLART. 5, CO. 2-BIS, LETT. B), DEL DL N. 34 DEL 2019')" 'CODICE AGGIUNTO IN ADE
        ' The typographic ’ in ALL’ARTICOLO is a different character from the straight quote, so
        ' it does not end the literal. The space before the closing quote is part of the literal
        ' and is stored with the description.
        sql = sql & vbCrLf & ", ('1900','Erario','AAAA',0,0,'1 Obbligatorio', 0, 'CONTRIBUTO SPORTIVI PROFESSIONISTI IMPATRIATI - ADESIONE AL REGIME AGEVOLATO DI CUI ALL’ARTICOLO 16, COMMA 5-QUATER, DEL D.LGS. N. 147 DEL 2015 ')" 'CODICE AGGIUNTO IN ADE
        sql = sql & vbCrLf & ", ('1930','Erario','AAAA',0,0,'1 Obbligatorio', 0, 'INTERESSI SUL RAVVEDIMENTO DI CUI ALL`ARTICOLO 13 DEL D.LGS. 472/1997 - ART. 16, COMMA 15-BIS, D.L. 201/2011')"   'CODICE AGGIUNTO IN ADE
        sql = sql & vbCrLf & ", ('1931','Erario','AAAA',0,0,'1 Obbligatorio', 0, 'TASSA SULLE UNITÀ DA DIPORTO - ART. 16, COMMA 2, D.L. 201/2011 – INTERESSI')"   'CODICE AGGIUNTO IN ADE
        sql = sql & vbCrLf & ", ('1932','Erario','AAAA',0,0,'1 Obbligatorio', 0, 'INTERESSI SUL RAVVEDIMENTO DI CUI ALL`ARTICOLO 13 DEL D.LGS. 472/1997 - ART. 16, COMMA 15-BIS, D.L. 201/2011 - AEROTAXI')"   'CODICE AGGIUNTO IN ADE
        sql = sql & vbCrLf & ", ('2600','Erario','AAAA',0,0,'1 Obbligatorio', 0, 'RESTITUZIONE, DA PARTE DELLE PP.AA., DEL CREDITO UTILIZZATO IN COMPENSAZIONE ART.7, C. 2 - DECRETO DEL MEF 14.01.2014')" 'CODICE AGGIUNTO IN ADE
        ' '3364', '3365' and '3366' form a base, SANZIONE and INTERESSI trio with AnnoMax 1. They
        ' are the only rows outside the '1501' to '1504' block where that flag is set.
        sql = sql & vbCrLf & ", ('3364','Erario','AAAA',0,0,'1 Obbligatorio', 1, 'ADDIZIONALE ERARIALE ALLA TASSA AUTOMOBILISTICA - ART. 23, C. 21, D.L. 98/2011')"  'CODICE AGGIUNTO IN ADE
        sql = sql & vbCrLf & ", ('3365','Erario','AAAA',0,0,'1 Obbligatorio', 1, 'ADDIZIONALE ERARIALE ALLA TASSA AUTOMOBILISTICA - ART. 23, C. 21, D.L. 98/2011 - SANZIONE')"  'CODICE AGGIUNTO IN ADE
        sql = sql & vbCrLf & ", ('3366','Erario','AAAA',0,0,'1 Obbligatorio', 1, 'ADDIZIONALE ERARIALE ALLA TASSA AUTOMOBILISTICA - ART. 23, C. 21, D.L. 98/2011 - INTERESSI')"  'CODICE AGGIUNTO IN ADE
        sql = sql & vbCrLf & ", ('3368','Erario','AAAA',0,0,'1 Obbligatorio', 0, 'IMPOSTA ERARIALE SUGLI AEROMOBILI PRIVATI DI CUI ALL`ART. 16, COMMA 11 E 15 BIS - D.L. 201/2011, CONV, CON MODIF., LEGGE N. 214/2011')" 'CODICE AGGIUNTO IN ADE
        sql = sql & vbCrLf & ", ('3370','Erario','AAAA',0,0,'1 Obbligatorio', 0, 'TASSA SULLE UNITÀ DA DIPORTO - ART. 16, COMMA 2, D.L. 201/2011')" 'CODICE AGGIUNTO IN ADE
        sql = sql & vbCrLf & ", ('3379','Erario','AAAA',0,0,'1 Obbligatorio', 0, 'IMPOSTA ERARIALE SUI VOLI DEI PASSEGGERI DI AEROTAXI DI CUI ALL`ART. 16, COMMA 10-BIS, D.L. 201/2011')" 'CODICE AGGIUNTO IN ADE
        sql = sql & vbCrLf & ", ('3500','Erario','AAAA',0,0,'1 Obbligatorio', 0, 'ECOTASSA - IMPOSTA PER L`ACQUISTO E L`IMMATRICOLAZIONE IN ITALIA DI VEICOLI DI CATEGORIA M1 CON EMISSIONI ECCEDENTI LA SOGLIA DI 160 CO2 G/KM - ARTICOLO 1, COMMA 1042, DELLA LEGGE N. 145 DEL 2018')" 'CODICE AGGIUNTO IN ADE
        sql = sql & vbCrLf & ", ('6044','Erario','AAAA',0,0,'1 Obbligatorio', 0, 'VERSAMENTO IVA - IMMISSIONE IN CONSUMO DEI PRODOTTI DAL DEPOSITO FISCALE O ESTRAZIONE DAL DEPOSITO DI UN DESTINATARIO REGISTRATO - ART. 1, COMMA 937, LEGGE N. 205/2017')"    'CODICE AGGIUNTO IN ADE
        ' The monthly descriptions from '6201' to '6212' and the quarterly ones from '6231' to
        ' '6234' are padded with spaces before the closing quote. The padding is inside the
        ' literal, so it is stored with the text. Any exact comparison on Descrizione for these
        ' codes has to include those trailing spaces.
        sql = sql & vbCrLf & ", ('6201','Erario','AAAA',0,0,'1 Obbligatorio', 0, 'VERSAMENTO IVA  IMMATRICOLAZIONE AUTO UE - MESE GENNAIO  ')"  'CODICE AGGIUNTO IN ADE
        sql = sql & vbCrLf & ", ('6202','Erario','AAAA',0,0,'1 Obbligatorio', 0, 'VERSAMENTO IVA IMMATRICOLAZIONE AUTO UE - MESE FEBBRAIO  ')"  'CODICE AGGIUNTO IN ADE
        sql = sql & vbCrLf & ", ('6203','Erario','AAAA',0,0,'1 Obbligatorio', 0, 'VERSAMENTO IVA IMMATRICOLAZIONE AUTO UE - MESE MARZO     ')"  'CODICE AGGIUNTO IN ADE
        sql = sql & vbCrLf & ", ('6204','Erario','AAAA',0,0,'1 Obbligatorio', 0, 'VERSAMENTO IVA IMMATRICOLAZIONE AUTO UE - MESE APRILE    ')" 'CODICE AGGIUNTO IN ADE
        sql = sql & vbCrLf & ", ('6205','Erario','AAAA',0,0,'1 Obbligatorio', 0, 'VERSAMENTO IVA IMMATRICOLAZIONE AUTO UE - MESE MAGGIO    ')" 'CODICE AGGIUNTO IN ADE
        sql = sql & vbCrLf & ", ('6206','Erario','AAAA',0,0,'1 Obbligatorio', 0, 'VERSAMENTO IVA IMMATRICOLAZIONE AUTO UE - MESE GIUGNO    ')" 'CODICE AGGIUNTO IN ADE
        sql = sql & vbCrLf & ", ('6207','Erario','AAAA',0,0,'1 Obbligatorio', 0, 'VERSAMENTO IVA IMMATRICOLAZIONE AUTO UE - MESE LUGLIO    ')" 'CODICE AGGIUNTO IN ADE
        sql = sql & vbCrLf & ", ('6208','Erario','AAAA',0,0,'1 Obbligatorio', 0, 'VERSAMENTO IVA IMMATRICOLAZIONE AUTO UE - MESE AGOSTO    ')" 'CODICE AGGIUNTO IN ADE
        sql = sql & vbCrLf & ", ('6209','Erario','AAAA',0,0,'1 Obbligatorio', 0, 'VERSAMENTO IVA IMMATRICOLAZIONE AUTO UE - MESE SETTEMBRE ')" 'CODICE AGGIUNTO IN ADE
        sql = sql & vbCrLf & ", ('6210','Erario','AAAA',0,0,'1 Obbligatorio', 0, 'VERSAMENTO IVA IMMATRICOLAZIONE AUTO UE - MESE OTTOBRE   ')" 'CODICE AGGIUNTO IN ADE
        sql = sql & vbCrLf & ", ('6211','Erario','AAAA',0,0,'1 Obbligatorio', 0, 'VERSAMENTO IVA IMMATRICOLAZIONE AUTO - MESE NOVEMBRE     ')" 'CODICE AGGIUNTO IN ADE
        sql = sql & vbCrLf & ", ('6212','Erario','AAAA',0,0,'1 Obbligatorio', 0, 'VERSAMENTO IVA IMMATRICOLAZIONE AUTO UE - MESE DICEMBRE  ')" 'CODICE AGGIUNTO IN ADE
        sql = sql & vbCrLf & ", ('6231','Erario','AAAA',0,0,'1 Obbligatorio', 0, 'VERSAMENTO INA IMMATRICOLAZIONE AUTO UE - PRIMO TRIMESTRE   ')" 'CODICE AGGIUNTO IN ADE
        sql = sql & vbCrLf & ", ('6232','Erario','AAAA',0,0,'1 Obbligatorio', 0, 'VERSAMENTO IVA IMMATRICOLAZIONE AUTO  UE -SECONDO TRIMESTRE ')" 'CODICE AGGIUNTO IN ADE
        sql = sql & vbCrLf & ", ('6233','Erario','AAAA',0,0,'1 Obbligatorio', 0, 'VERSAMENTO IVA IMMATRICOLAZIONE AUTO UE -TERZO TRIMESTRE    ')" 'CODICE AGGIUNTO IN ADE
        sql = sql & vbCrLf & ", ('6234','Erario','AAAA',0,0,'1 Obbligatorio', 0, 'VERSAMENTO IVA IMMATRICOLAZIONE AUTO UE - QUARTO TRIMESTRE  ')" 'CODICE AGGIUNTO IN ADE
        ' '6301' to '6312' repeat one description, with only the month name changed and each
        ' labelled '3 Non compilare'. The double space after BENI, and the varying spaces before
        ' the dash, are part of each literal and are stored as written.
        sql = sql & vbCrLf & ", ('6301','Erario','AAAA',0,0,'3 Non compilare', 0, 'VERSAMENTO IVA - ESTRAZIONE BENI  DEPOSITO IVA - MESE GENNAIO - ARTICOLO 50-BIS, COMMA 6, D.L. N. 331/1993')" 'CODICE AGGIUNTO IN ADE
        sql = sql & vbCrLf & ", ('6302','Erario','AAAA',0,0,'3 Non compilare', 0, 'VERSAMENTO IVA - ESTRAZIONE BENI  DEPOSITO IVA - MESE FEBBRAIO - ARTICOLO 50-BIS, COMMA 6, D.L. N. 331/1993')" 'CODICE AGGIUNTO IN ADE
        sql = sql & vbCrLf & ", ('6303','Erario','AAAA',0,0,'3 Non compilare', 0, 'VERSAMENTO IVA - ESTRAZIONE BENI  DEPOSITO IVA - MESE MARZO - ARTICOLO 50-BIS, COMMA 6, D.L. N. 331/1993')" 'CODICE AGGIUNTO IN ADE
        sql = sql & vbCrLf & ", ('6304','Erario','AAAA',0,0,'3 Non compilare', 0, 'VERSAMENTO IVA - ESTRAZIONE BENI  DEPOSITO IVA - MESE APRILE  - ARTICOLO 50-BIS, COMMA 6, D.L. N. 331/1993')" 'CODICE AGGIUNTO IN ADE
        sql = sql & vbCrLf & ", ('6305','Erario','AAAA',0,0,'3 Non compilare', 0, 'VERSAMENTO IVA - ESTRAZIONE BENI  DEPOSITO IVA - MESE MAGGIO  - ARTICOLO 50-BIS, COMMA 6, D.L. N. 331/1993')" 'CODICE AGGIUNTO IN ADE
        sql = sql & vbCrLf & ", ('6306','Erario','AAAA',0,0,'3 Non compilare', 0, 'VERSAMENTO IVA - ESTRAZIONE BENI  DEPOSITO IVA - MESE GIUGNO  - ARTICOLO 50-BIS, COMMA 6, D.L. N. 331/1993')" 'CODICE AGGIUNTO IN ADE
        sql = sql & vbCrLf & ", ('6307','Erario','AAAA',0,0,'3 Non compilare', 0, 'VERSAMENTO IVA - ESTRAZIONE BENI  DEPOSITO IVA - MESE LUGLIO  - ARTICOLO 50-BIS, COMMA 6, D.L. N. 331/1993')" 'CODICE AGGIUNTO IN ADE
        sql = sql & vbCrLf & ", ('6308','Erario','AAAA',0,0,'3 Non compilare', 0, 'VERSAMENTO IVA - ESTRAZIONE BENI  DEPOSITO IVA - MESE AGOSTO  - ARTICOLO 50-BIS, COMMA 6, D.L. N. 331/1993')" 'CODICE AGGIUNTO IN ADE
        sql = sql & vbCrLf & ", ('6309','Erario','AAAA',0,0,'3 Non compilare', 0, 'VERSAMENTO IVA - ESTRAZIONE BENI  DEPOSITO IVA - MESE SETTEMBRE  - ARTICOLO 50-BIS, COMMA 6, D.L. N. 331/1993')" 'CODICE AGGIUNTO IN ADE
        sql = sql & vbCrLf & ", ('6310','Erario','AAAA',0,0,'3 Non compilare', 0, 'VERSAMENTO IVA - ESTRAZIONE BENI  DEPOSITO IVA - MESE OTTOBRE   - ARTICOLO 50-BIS, COMMA 6, D.L. N. 331/1993')" 'CODICE AGGIUNTO IN ADE
        sql = sql & vbCrLf & ", ('6311','Erario','AAAA',0,0,'3 Non compilare', 0, 'VERSAMENTO IVA - ESTRAZIONE BENI  DEPOSITO IVA - MESE NOVEMBRE - ARTICOLO 50-BIS, COMMA 6, D.L. N. 331/1993')" 'CODICE AGGIUNTO IN ADE
        sql = sql & vbCrLf & ", ('6312','Erario','AAAA',0,0,'3 Non compilare', 0, 'VERSAMENTO IVA - ESTRAZIONE BENI  DEPOSITO IVA - MESE DICEMBRE  - ARTICOLO 50-BIS, COMMA 6, D.L. N. 331/1993')" 'CODICE AGGIUNTO IN ADE
        ' '7497' to '7502' are the first rows in the statement with both CodUff_SiNo and
        ' CodAtto_SiNo set to 1. Across the whole statement, every row with that 1,1 pair is also
        ' labelled '3 Non compilare'.
        sql = sql & vbCrLf & ", ('7497','Erario','AAAA',1,1,'3 Non compilare', 0, 'CREDITO IVA UTILIZZATO IN COMPENSAZIONE IN VIOLAZIONE DELL’ARTICOLO 10 DEL D.L. 78/2009 – IMPOSTA')" 'CODICE AGGIUNTO IN ADE
        sql = sql & vbCrLf & ", ('7498','Erario','AAAA',1,1,'3 Non compilare', 0, 'CREDITO IVA UTILIZZATO IN COMPENSAZIONE IN VIOLAZIONE DELL’ARTICOLO 10 DEL D.L. 78/2009 – INTERESSI')" 'CODICE AGGIUNTO IN ADE
        sql = sql & vbCrLf & ", ('7499','Erario','AAAA',1,1,'3 Non compilare', 0, 'CREDITO IVA UTILIZZATO IN COMPENSAZIONE IN VIOLAZIONE DELL’ARTICOLO 10 DEL D.L. 78/2009 - SANZIONE')" 'CODICE AGGIUNTO IN ADE
        ' As with '1860', the apostrophes are left out here, giving DALLAGENZIA and ALLEMERGENZA,
        ' which keeps the single-quoted literal intact.
        sql = sql & vbCrLf & ", ('7500','Erario','AAAA',1,1,'3 Non compilare', 0, 'RECUPERO CONTRIBUTI A FONDO PERDUTO EROGATI DALLAGENZIA DELLE ENTRATE IN RELAZIONE ALLEMERGENZA COVID-19 - CONTRIBUTO')"
        sql = sql & vbCrLf & ", ('7501','Erario','AAAA',1,1,'3 Non compilare', 0, 'RECUPERO CONTRIBUTI A FONDO PERDUTO EROGATI DALLAGENZIA DELLE ENTRATE IN RELAZIONE ALLEMERGENZA COVID-19 - INTERESSI')"
        sql = sql & vbCrLf & ", ('7502','Erario','AAAA',1,1,'3 Non compilare', 0, 'RECUPERO CONTRIBUTI A FONDO PERDUTO EROGATI DALLAGENZIA DELLE ENTRATE IN RELAZIONE ALLEMERGENZA COVID-19 - SANZIONI')"
        ' From here on, TipoTributo is no longer always 'Erario': '752T' to '761T' use 'A.G.C.M.',
        ' and later blocks use 'INPS', 'INPDAP' and 'Demanio Marittimo'. The value is stored as
        ' the exact string given, periods included, so a filter on TipoTributo must match that
        ' spelling.
        sql = sql & vbCrLf & ", ('752T','A.G.C.M.','AAAA',0,0,'1 Obbligatorio', 0, 'SANZIONI AMMINISTRATIVE IRROGATE DALL`AUTORITA` GARANTE DELLA CONCORRENZA E DEL MERCATO')" 'CODICE AGGIUNTO IN ADE
        sql = sql & vbCrLf & ", ('753T','A.G.C.M.','AAAA',0,0,'1 Obbligatorio', 0, 'INTERESSI O MAGGIORAZIONI SU SANZIONI AMMINISTRATIVE PECUNIARIE IRROGATE DALL`AUTORITA` GARANTE DELLA CONCORRENZA E DEL MERCATO')" 'CODICE AGGIUNTO IN ADE
        sql = sql & vbCrLf & ", ('760T','A.G.C.M.','AAAA',0,0,'1 Obbligatorio', 0, 'SANZIONI AMMINISTRATIVE PECUNIARIE DI CUI AI DECRETI LEGISLATIVI N. 145 E N. 146 DEL 2 AGOSTO 2007, DI COMPETENZA DELL`AUTORITA` GARANTE DELLA CONCORRENZA E DEL MERCATO-ART.9, C. 1, DEL D.L. 30 DICEMBRE 2008, N. 207')" 'CODICE AGGIUNTO IN ADE
        sql = sql & vbCrLf & ", ('761T','A.G.C.M.','AAAA',0,0,'1 Obbligatorio', 0, 'INTERESSI O MAGGIORAZIONI SU SANZIONI AMMINISTRATIVE PECUNIARIE DI CUI A DECRETI LEGISLATIVI N. 145 E 146 DEL 2 AGOSTO 2007, DI COMPETENZA DELL`AUTORITA` GARANTE DELLA CONCORRENZA E DEL MERCATO - ART. 9, C. 1, DEL D.L. 30/12/2008, N. 207')" 'CODICE AGGIUNTO IN ADE
        sql = sql & vbCrLf & ", ('8077','Erario','AAAA',0,0,'3 Non compilare', 0, 'CONTRIBUTO A FONDO PERDUTO-RESTITUZIONE SOMME NON SPETTANTI-CAPITALE-ART.25 DL19/5/20,N34')" 'CODICE AGGIUNTO IN ADE
        sql = sql & vbCrLf & ", ('8078','Erario','AAAA',0,0,'3 Non compilare', 0, 'CONTRIBUTO A FONDO PERDUTO-RESTITUZIONE SOMME NON SPETTANTI-INTERESSI-ART.25-DL19/5/20,N.34')" 'CODICE AGGIUNTO IN ADE
        sql = sql & vbCrLf & ", ('8079','Erario','AAAA',0,0,'3 Non compilare', 0, 'CONTRIBUTO A FONDO PERD-RESTIT.SOMME NON SPETTANTI-SANZIONE-ART.25-DL19/5/20,N.34')" 'CODICE AGGIUNTO IN ADE
        sql = sql & vbCrLf & ", ('8080','Erario','AAAA',0,0,'1 Obbligatorio', 0, 'VERSAMENTO DELLE IMPOSTE, SANZIONI ED INTERESSI AI FINI DELLA REGOLARIZZAZIONEDELLE ATTIVITA` DEPOSITATE E DELLE SOMME DETENUTE ALL` ESTERO - ARTICOLO 5-SEPTIES DEL DECRETO LEGGE N. 148/2017')" 'CODICE AGGIUNTO IN ADE
        ' '8082' is the first row with CodUff_SiNo 1 and CodAtto_SiNo 0, the third flag
        ' combination. The 'A201' to 'A204', GA, 'LIFA', MA and 'T89T' to 'T99T' rows use it as
        ' well.
        sql = sql & vbCrLf & ", ('8082','Erario','AAAA',1,0,'1 Obbligatorio', 0, 'LITI FISCALI PENDENTI - DEFINIZIONE AI SENSI DELL`ARTICOLO 39, COMMA 12, DEL DECRETO LEGGE 6 LUGLIO 2011, N. 98')" 'CODICE AGGIUNTO IN ADE
        sql = sql & vbCrLf & ", ('8084','Erario','AAAA',0,0,'1 Obbligatorio', 0, 'RESTITUZIONE DI SOMME EROGATE DALL`AGENZIA DELLE ENTRATE INDEBITAMENTE PERCEPITE - IMPOSTA')" 'CODICE AGGIUNTO IN ADE
        sql = sql & vbCrLf & ", ('8085','Erario','AAAA',0,0,'1 Obbligatorio', 0, 'RESTITUZIONE DI SOMME EROGATE DALL`AGENZIA DELLE ENTRATE INDEBITAMENTE  PERCEPITE -  INTERESSI')" 'CODICE AGGIUNTO IN ADE
        sql = sql & vbCrLf & ", ('8086','Erario','AAAA',0,0,'1 Obbligatorio', 0, 'RESTITUZIONE DI SOMME EROGATE DALL`AGENZIA DELLE ENTRATE INDEBITAMENTE  PERCEPITE -  SANZIONI')" 'CODICE AGGIUNTO IN ADE
        sql = sql & vbCrLf & ", ('8109','Erario','AAAA',0,0,'1 Obbligatorio', 0, 'DEFINIZIONE DELLE LITI FISCALI PENDENTI AI SENSI DELL`ARTICOLO 3, COMMA 2-BIS, DEL  DECRETO LEGGE 25 MARZO 2010, N. 40- RISOLUZIONE N. 53/E DEL 21.06.2010')" 'CODICE AGGIUNTO IN ADE
        sql = sql & vbCrLf & ", ('8114','Erario','AAAA',0,0,'3 Non compilare', 0, 'SANZIONE DI CUI ALL` ART. 11, C. 1 DLGS. N.  471/97  AI SENSI DELL`ART. 2, C. 1 DL . N. 16 DEL 2/3/2012 - RIMESSIONE IN BONIS')" 'CODICE AGGIUNTO IN ADE
        sql = sql & vbCrLf & ", ('8115','Erario','AAAA',0,0,'3 Non compilare', 0, 'SANZIONE  DI CUI ALL`ART. 11, C. 1, DEL DLGS N. 471/97 DOVUTA AI SENSI DELL`ART. 2, C. 2 DEL DL N. 16/2012- RIMESSIONE IN BONIS 5 PER MILLE')" 'CODICE AGGIUNTO IN ADE
        sql = sql & vbCrLf & ", ('8128','Erario','AAAA',0,0,'3 Non compilare', 0, 'CONTRIBUTO A FONDO PERDUTO DECRETO SOSTEGNI  RESTITUZIONE SPONTANEA - CAPITALE  ART. 1 DL N. 41 DEL 2021')" 'CODICE AGGIUNTO IN ADE
        sql = sql & vbCrLf & ", ('8129','Erario','AAAA',0,0,'3 Non compilare', 0, 'CONTRIBUTO A FONDO PERDUTO DECRETO SOSTEGNI  RESTITUZIONE SPONTANEA - INTERESSI  ART. 1 c. 5, DL n. 73 del 2021')" 'CODICE AGGIUNTO IN ADE
        sql = sql & vbCrLf & ", ('8130','Erario','AAAA',0,0,'3 Non compilare', 0, 'CONTRIBUTO A FONDO PERDUTO DECRETO SOSTEGNI  RESTITUZIONE SPONTANEA - SANZIONE  ART. 1 DL N. 41 DEL 2021')" 'CODICE AGGIUNTO IN ADE
        sql = sql & vbCrLf & ", ('8131','Erario','AAAA',0,0,'3 Non compilare', 0, 'CONTRIBUTO A FONDO PERDUTO DECRETO SOSTEGNI-BIS STAGIONALE -  RESTITUZIONE SPONTANEA - CAPITALE - ART. 1, C. 5., DL N. 73 DEL 2021')" 'CODICE AGGIUNTO IN ADE
        sql = sql & vbCrLf & ", ('8132','Erario','AAAA',0,0,'3 Non compilare', 0, 'CONTRIBUTO A FONDO PERDUTO DECRETO SOSTEGNI-BIS STAGIONALE - RESTITUZIONE SPONTANEA - INTERESSI - ART. 1, C. 5., DL N. 73 DEL 2021')" 'CODICE AGGIUNTO IN ADE
        sql = sql & vbCrLf & ", ('8133','Erario','AAAA',0,0,'3 Non compilare', 0, 'CONTRIBUTO A FONDO PERDUTO DECRETO SOSTEGNI-BIS STAGIONALE - RESTITUZIONE SPONTANEA - SANZIONE - ART. 1, C. 5., DL n. 73 DEL 2021')" 'CODICE AGGIUNTO IN ADE
        sql = sql & vbCrLf & ", ('8200','Erario','AAAA',0,0,'3 Non compilare', 0, 'DEFINIZIONE INCENTIVI CONTO ENERGIA  ARTICOLO 36, COMMA 2, DEL DECRETO-LEGGE 26/10/2019, N. 124')" 'CODICE AGGIUNTO IN ADE
        sql = sql & vbCrLf & ", ('8935','Erario','AAAA',0,0,'1 Obbligatorio', 0, 'SANZIONE DI CUI ALL`ARTICOLO 13 DEL D.LGS. 472/1997 - RAVVEDIMENTO - ART. 16, COMMA 15-BIS, D.L. 201/2011 ')" 'CODICE AGGIUNTO IN ADE
        sql = sql & vbCrLf & ", ('8936','Erario','AAAA',0,0,'1 Obbligatorio', 0, 'TASSA SULLE UNITÀ DA DIPORTO - ART. 16, COMMA 2, D.L. 201/2011 - SANZIONE')" 'CODICE AGGIUNTO IN ADE
        sql = sql & vbCrLf & ", ('8937','Erario','AAAA',0,0,'1 Obbligatorio', 0, 'SANZIONE DI CUI ALL`ARTICOLO 13 DEL D.LGS. 472/1997 - RAVVEDIMENTO - ART. 16, COMMA 15-BIS, D.L. 201/2011 - AEROTAXI')" 'CODICE AGGIUNTO IN ADE
        sql = sql & vbCrLf & ", ('941S','Erario','AAAA',0,0,'3 Non compilare', 0, 'RIVERSAMENTO DA PARTE DEGLI INTERMEDIARI CONVENZIONATI DELLE SOMME RISCOSSE NEL TERRITORIO DELLA REGIONE SICILIANA  A TITOLO DI CONTRIBUTO UNIFICATO PER LE SPESE DI GIUSTIZIA E DEI RELATIVI INTERESSI')" 'CODICE AGGIUNTO IN ADE
        sql = sql & vbCrLf & ", ('941T','Erario','AAAA',0,0,'3 Non compilare', 0, 'RIVERSAMENTO DA PARTE DEGLI INTERMEDIARI CONVENZIONATI DELLE SOMME RISCOSSE NEL RESTANTE TERRITORIO NAZIONALE  A TITOLO DI CONTRIBUTO UNIFICATO PER LE SPESE DI GIUSTIZIA E DEI RELATIVI INTERESSI')" 'CODICE AGGIUNTO IN ADE
        ' The A-series mixes flag combinations: 'A100' to 'A138' and 'A500' to 'A502' use 1,1 with
        ' '3 Non compilare', while 'A201' to 'A204' use 1,0.
        sql = sql & vbCrLf & ", ('A100','Erario','AAAA',1,1,'3 Non compilare', 0, 'SPESE DI NOTIFICA PER ATTI IMPOSITIVI')" 'CODICE AGGIUNTO IN ADE
        sql = sql & vbCrLf & ", ('A130','Erario','AAAA',1,1,'3 Non compilare', 0, 'IMPOSTA SOSTITUTIVA DELLE IMPOSTE IPOTECARIA E CATASTALE PER I CONTRATTI DI LEASING IMMOBILIARE DI CUI ALL’ART. 1, C. 16, L. N. 220/2010 – AVVISO DI LIQUIDAZIONE')" 'CODICE AGGIUNTO IN ADE
        sql = sql & vbCrLf & ", ('A131','Erario','AAAA',1,1,'3 Non compilare', 0, 'SANZIONE AMMINISTRATIVA SU IMPOSTA SOSTITUTIVA DELLE IMPOSTE IPOTECARIA E CATASTALE PER I CONTRATTI DI LEASING IMMOBILIARE DI CUI ALL’ART.1, C. 16, L. N. 220/2010 – AVVISO DI LIQUIDAZIONE')" 'CODICE AGGIUNTO IN ADE
        sql = sql & vbCrLf & ", ('A132','Erario','AAAA',1,1,'3 Non compilare', 0, 'INTERESSI SU IMPOSTA SOSTITUTIVA DELLE IMPOSTE IPOTECARIA E CATASTALE PER I CONTRATTI DI LEASING IMMOBILIARE DI CUI ALL’ART. 1, C. 16, L. N. 220/2010 – AVVISO DI LIQUIDAZIONE')" 'CODICE AGGIUNTO IN ADE
        sql = sql & vbCrLf & ", ('A135','Erario','AAAA',1,1,'3 Non compilare', 0, 'LOCAZIONE E AFFITTO DI BENI IMMOBILI – Imposta di Registro - Avviso di Liquidazione dell’Imposta-Irrogazione delle Sanzioni')" 'CODICE AGGIUNTO IN ADE
        sql = sql & vbCrLf & ", ('A136','Erario','AAAA',1,1,'3 Non compilare', 0, 'LOCAZIONE E AFFITTO DI BENI IMMOBILI – Imposta di Bollo - Avviso di Liquidazione dell’Imposta-Irrogazione delle Sanzioni')" 'CODICE AGGIUNTO IN ADE
        sql = sql & vbCrLf & ", ('A137','Erario','AAAA',1,1,'3 Non compilare', 0, 'LOCAZIONE E AFFITTO DI BENI IMMOBILI – Sanzioni - Avviso di Liquidazione dell’Imposta-Irrogazione delle Sanzioni')" 'CODICE AGGIUNTO IN ADE
        sql = sql & vbCrLf & ", ('A138','Erario','AAAA',1,1,'3 Non compilare', 0, 'LOCAZIONE E AFFITTO DI BENI IMMOBILI – Interessi - Avviso di Liquidazione dell’Imposta-Irrogazione delle Sanzioni')" 'CODICE AGGIUNTO IN ADE
        ' Within the 'A201' to 'A204' group, only this first row is '1 Obbligatorio'. The
        ' SANZIONE, INTERESSI and SPESE DI NOTIFICA rows that follow are labelled '2 Facoltativo'.
        sql = sql & vbCrLf & ", ('A201','Erario','AAAA',1,0,'1 Obbligatorio', 0, 'DECRETO TAVOLARE - IMPOSTA IPOTECARIA')" 'CODICE AGGIUNTO IN ADE
        sql = sql & vbCrLf & ", ('A202','Erario','AAAA',1,0,'2 Facoltativo', 0, 'DECRETO TAVOLARE - SANZIONE')" 'CODICE AGGIUNTO IN ADE
        sql = sql & vbCrLf & ", ('A203','Erario','AAAA',1,0,'2 Facoltativo', 0, 'DECRETO TAVOLARE - INTERESSI')" 'CODICE AGGIUNTO IN ADE
        sql = sql & vbCrLf & ", ('A204','Erario','AAAA',1,0,'2 Facoltativo', 0, 'DECRETO TAVOLARE - SPESE DI NOTIFICA')" 'CODICE AGGIUNTO IN ADE
        sql = sql & vbCrLf & ", ('A500','Erario','AAAA',1,1,'3 Non compilare', 0, 'ADDIZIONALE ERARIALE ALLA TASSA AUTOMOBILISTICA - ART. 23, C. 21, D.L. 98/2011 - ATTO DI ACCERTAMENTO')"   'CODICE AGGIUNTO IN ADE
        sql = sql & vbCrLf & ", ('A501','Erario','AAAA',1,1,'3 Non compilare', 0, 'ADDIZIONALE ERARIALE ALLA TASSA AUTOMOBILISTICA - ART. 23, C. 21, D.L. 98/2011 - SANZIONE- ATTO DI ACCERTAMENTO')"   'CODICE AGGIUNTO IN ADE
        sql = sql & vbCrLf & ", ('A502','Erario','AAAA',1,1,'3 Non compilare', 0, 'ADDIZIONALE ERARIALE ALLA TASSA AUTOMOBILISTICA - ART. 23, C. 21, D.L. 98/2011 - INTERESSI -ATTO DI ACCERTAMENTO')"   'CODICE AGGIUNTO IN ADE
        ' The BD, CC, CG and MB families share one shape: a base code ending in 00 or 01, plus
        ' variants ending in 03, 07, 15, 16, 18 and 20 whose descriptions name a region or
        ' province. Each variant is a separate row labelled '3 Non compilare', so adding a variant
        ' to one family does not add it to the others.
        sql = sql & vbCrLf & ", ('BD01','Erario','AAAA',0,0,'3 Non compilare', 0, 'BOLLO DIGITALE')" 'CODICE AGGIUNTO IN ADE
        sql = sql & vbCrLf & ", ('BD03','Erario','AAAA',0,0,'3 Non compilare', 0, 'BOLLO DIGITALE – BOLZANO (provincia)')" 'CODICE AGGIUNTO IN ADE
        sql = sql & vbCrLf & ", ('BD07','Erario','AAAA',0,0,'3 Non compilare', 0, 'BOLLO DIGITALE – FVG (Regione Friuli)')" 'CODICE AGGIUNTO IN ADE
        sql = sql & vbCrLf & ", ('BD15','Erario','AAAA',0,0,'3 Non compilare', 0, 'BOLLO DIGITALE – SARDEGNA')" 'CODICE AGGIUNTO IN ADE
        sql = sql & vbCrLf & ", ('BD16','Erario','AAAA',0,0,'3 Non compilare', 0, 'BOLLO DIGITALE – SICILIA')" 'CODICE AGGIUNTO IN ADE
        sql = sql & vbCrLf & ", ('BD18','Erario','AAAA',0,0,'3 Non compilare', 0, 'BOLLO DIGITALE – TRENTO (Provincia)')" 'CODICE AGGIUNTO IN ADE
        sql = sql & vbCrLf & ", ('BD20','Erario','AAAA',0,0,'3 Non compilare', 0, 'BOLLO DIGITALE - VALLE D`AOSTA')" 'CODICE AGGIUNTO IN ADE
        sql = sql & vbCrLf & ", ('C300','Erario','AAAA',0,0,'1 Obbligatorio', 0, 'BREVETTI E DISEGNI – DEPOSITO, ANNUALITÀ. DIRITTI DI OPPOSIZIONE. ALTRI TRIBUTI')" 'CODICE AGGIUNTO IN ADE
        sql = sql & vbCrLf & ", ('C301','Erario','AAAA',0,0,'1 Obbligatorio', 0, 'ANNUALITÀ CONVALIDA BREVETTO EUROPEO')" 'CODICE AGGIUNTO IN ADE
        sql = sql & vbCrLf & ", ('C302','Erario','AAAA',0,0,'1 Obbligatorio', 0, 'MARCHIO – PRIMO DEPOSITO, RINNOVO')" 'CODICE AGGIUNTO IN ADE
        sql = sql & vbCrLf & ", ('CBSC','Erario','AAAA',0,0,'1 Obbligatorio', 0, 'SANZ. AMM.VE PECUNIARIE DI COMPETENZA CONSOB - D. LGS. 58/1998 - QUOTA CONSOB')" 'CODICE AGGIUNTO IN ADE
        sql = sql & vbCrLf & ", ('CBSE','Erario','AAAA',0,0,'1 Obbligatorio', 0, 'SANZ. AMM.VE PECUNIARIE DI COMPETENZA CONSOB - D. LGS. 58/1998 - QUOTA STATO')" 'CODICE AGGIUNTO IN ADE
        sql = sql & vbCrLf & ", ('CC00','Erario','AAAA',0,0,'3 Non compilare', 0, 'RIVERSAMENTI INTERMEDIARI - MARCA CAMBIALI / CONTRATTI DI BORSA')" 'CODICE AGGIUNTO IN ADE
        sql = sql & vbCrLf & ", ('CC03','Erario','AAAA',0,0,'3 Non compilare', 0, 'RIVERSAMENTI INTERMEDIARI - MARCA CAMBIALI / CONTRATTI DI BORSA - BOLZANO')" 'CODICE AGGIUNTO IN ADE
        sql = sql & vbCrLf & ", ('CC07','Erario','AAAA',0,0,'3 Non compilare', 0, 'RIVERSAMENTI INTERMEDIARI - MARCA CAMBIALI/CONTRATTI DI BORSA - FVG')" 'CODICE AGGIUNTO IN ADE
        sql = sql & vbCrLf & ", ('CC15','Erario','AAAA',0,0,'3 Non compilare', 0, 'RIVERSAMENTI INTERMEDIARI - MARCA CAMBIALI / CONTRATTI DI BORSA - SARDEGNA')" 'CODICE AGGIUNTO IN ADE
        sql = sql & vbCrLf & ", ('CC16','Erario','AAAA',0,0,'3 Non compilare', 0, 'RIVERSAMENTI INTERMEDIARI - MARCA CAMBIALI / CONTRATTI DI BORSA - SICILIA')" 'CODICE AGGIUNTO IN ADE
        sql = sql & vbCrLf & ", ('CC18','Erario','AAAA',0,0,'3 Non compilare', 0, 'RIVERSAMENTI INTERMEDIARI - MARCA CAMBIALI / CONTRATTI DI BORSA - TRENTO')" 'CODICE AGGIUNTO IN ADE
        sql = sql & vbCrLf & ", ('CC20','Erario','AAAA',0,0,'3 Non compilare', 0, 'RIVERSAMENTI INTERMEDIARI - MARCA CAMBIALI / CONTRATTI DI BORSA - VALLE D`AOSTA')" 'CODICE AGGIUNTO IN ADE
        ' 'CFAS', 'CFLD' and 'CFZP' are typed 'INPS' with '1 Obbligatorio' and flags 0,0. Their
        ' abbreviated descriptions are stored exactly as written.
        sql = sql & vbCrLf & ", ('CFAS','INPS','AAAA',0,0,'1 Obbligatorio', 0, 'CONTR.FORFETTARIO 156 EURO - EMERS.LAV.IRREGOLARE -SETT.ASS.PERS-DM.7/7/2020')" 'CODICE AGGIUNTO IN ADE
        sql = sql & vbCrLf & ", ('CFLD','INPS','AAAA',0,0,'1 Obbligatorio', 0, 'CONTR.FORFETTARIO 156 EURO-EMERS.LAV.IRREGOLARE-SET.LAV.DOM.E SOS.FAM-DM.7/7/2020')" 'CODICE AGGIUNTO IN ADE
        sql = sql & vbCrLf & ", ('CFZP','INPS','AAAA',0,0,'1 Obbligatorio', 0, 'CONTR.FORFETTARIO 300E URO - EMERS.LAV.IRREGOLARE SET.AGR-ALL-ZOOT-PES-DM7/7/2020')" 'CODICE AGGIUNTO IN ADE
        sql = sql & vbCrLf & ", ('CG00','Erario','AAAA',0,0,'3 Non compilare', 0, 'RIVERSAMENTI INTERMEDIARI - TASSE CONCESSIONI GOVERNATIVE')" 'CODICE AGGIUNTO IN ADE
        sql = sql & vbCrLf & ", ('CG03','Erario','AAAA',0,0,'3 Non compilare', 0, 'RIVERSAMENTI INTERMEDIARI - TASSE CONCESSIONI GOVERNATIVE - BOLZANO')" 'CODICE AGGIUNTO IN ADE
        sql = sql & vbCrLf & ", ('CG07','Erario','AAAA',0,0,'3 Non compilare', 0, 'RIVERSAMENTI INTERMEDIARI - TASSE CONCESSIONI GOVERNATIVE - FVG')" 'CODICE AGGIUNTO IN ADE
        sql = sql & vbCrLf & ", ('CG15','Erario','AAAA',0,0,'3 Non compilare', 0, 'RIVERSAMENTI INTERMEDIARI - TASSE CONCESSIONI GOVERNATIVE - SARDEGNA')" 'CODICE AGGIUNTO IN ADE
        sql = sql & vbCrLf & ", ('CG16','Erario','AAAA',0,0,'3 Non compilare', 0, 'RIVERSAMENTI INTERMEDIARI - TASSE CONCESSIONI GOVERNATIVE - SICILIA')" 'CODICE AGGIUNTO IN ADE
        sql = sql & vbCrLf & ", ('CG18','Erario','AAAA',0,0,'3 Non compilare', 0, 'RIVERSAMENTI INTERMEDIARI - TASSE CONCESSIONI GOVERNATIVE - TRENTO')" 'CODICE AGGIUNTO IN ADE
        sql = sql & vbCrLf & ", ('CG20','Erario','AAAA',0,0,'3 Non compilare', 0, 'RIVERSAMENTI INTERMEDIARI - TASSE CONCESSIONI GOVERNATIVE - VALLE D`AOSTA')" 'CODICE AGGIUNTO IN ADE
        sql = sql & vbCrLf & ", ('CLOC','Erario','AAAA',0,0,'3 Non compilare', 0, 'FINANZIAMENTO DEL CONTRATTO DI LAVORO OCCASIONALE  ART. 54-BIS D.L. N. 50/2017.')" 'CODICE AGGIUNTO IN ADE
        ' 'CPEO' is written with the letter O, so in text order it sorts after 'CPE1' to 'CPE8',
        ' even though it is listed before them.
        sql = sql & vbCrLf & ", ('CPEO','INPS','AAAA',0,0,'1 Obbligatorio', 0, 'CONTRIBUTI A FAVORE DEI LAVORATORI DIPENDENTI ISCRITTI AL FPLD - GESTIONE ORDINARIA - IN ASPETTATIVA PER CARICHE PUBBLICHE ELETTIVE - ART. 38 DELLA LEGGE  N. 488/1999')"   'CODICE AGGIUNTO IN ADE
        ' The CPE descriptions are among the longest in the statement. If the engine rejects a
        ' value as too long for Descrizione, the error stops the single cn.Execute call that
        ' carries every row, and control passes to Errore.
        sql = sql & vbCrLf & ", ('CPE1','INPS','AAAA',0,0,'1 Obbligatorio', 0, 'CONTRIBUTI A FAVORE DEI LAVORATORI DIPENDENTI ISCRITTI AL FONDO PENSIONI LAVORATORI DIPENDENTI (FPLD) - GESTIONE ASSICURATIVA PER IL PERSONALE ENEL E DELLE AZIENDE ELETTRICHE PRIVATE - IN ASPETTATIVA PER CARICHE PUBBLICHE ELETTIVE - ART. 38 DELLA LEGGE N. 488/1999')"
        sql = sql & vbCrLf & ", ('CPE2','INPS','AAAA',0,0,'1 Obbligatorio', 0, 'CONTRIBUTI A FAVORE DEI LAVORATORI DIPENDENTI ISCRITTI AL FONDO PENSIONI LAVORATORI DIPENDENTI (FPLD) - GESTIONE ASSICURATIVA PER IL PERSONALE ADDETTO AI PUBBLICI SERVIZI DI TRASPORTO - IN ASPETTATIVA PER CARICHE PUBBLICHE ELETTIVE - ART. 38 DELLA LEGGE N. 488/1999')"
        sql = sql & vbCrLf & ", ('CPE3','INPS','AAAA',0,0,'1 Obbligatorio', 0, 'CONTRIBUTI A FAVORE DEI LAVORATORI DIPENDENTI ISCRITTI AL FONDO PENSIONI LAVORATORI DIPENDENTI (FPLD) - GESTIONE ASSICURATIVA PER IL PERSONALE ADDETTO AI PUBBLICI SERVIZI DI TELEFONIA - IN ASPETTATIVA PER CARICHE PUBBLICHE ELETTIVE – ART. 38 DELLA LEGGE N. 488/1999')"
        sql = sql & vbCrLf & ", ('CPE4','INPS','AAAA',0,0,'1 Obbligatorio', 0, 'CONTRIBUTI A FAVORE DEI LAVORATORI DIPENDENTI ISCRITTI AL FONDO DI PREVIDENZA PER IL PERSONALE DI VOLO DIPENDENTE DELLE AZIENDE DI NAVIGAZIONE AEREA, IN ASPETTATIVA PER CARICHE PUBBLICHE ELETTIVE - ART. 38 DELLA LEGGE N. 488/1999')"
        sql = sql & vbCrLf & ", ('CPE5','INPS','AAAA',0,0,'1 Obbligatorio', 0, 'CONTRIBUTI A FAVORE DEI LAVORATORI DIPENDENTI ISCRITTI AL FONDO DI PREVIDENZA PER GLI IMPIEGATI DIPENDENTI DAI CONCESSIONARI DEL SERVIZIO DI RISCOSSIONE TRIBUTI E DELLE ALTRE ENTRATE DELLO STATO E DEGLI ENTI PUBBLICI, IN ASPETTATIVA PER CARICHE PUBBLICHE ELETTIVE - ART. 38 DELLA LEGGE N. 488/1999')"
        sql = sql & vbCrLf & ", ('CPE6','INPS','AAAA',0,0,'1 Obbligatorio', 0, 'CONTRIBUTI A FAVORE DEI LAVORATORI DIPENDENTI ISCRITTI ALL’EX GESTIONE IPOST, IN ASPETTATIVA PER CARICHE PUBBLICHE ELETTIVE - ART. 38 DELLA LEGGE N. 488/1999')"
        sql = sql & vbCrLf & ", ('CPE7','INPS','AAAA',0,0,'1 Obbligatorio', 0, 'CONTRIBUTI A FAVORE DEI LAVORATORI DIPENDENTI ISCRITTI ALL’EX GESTIONE ENPALS, IN ASPETTATIVA PER CARICHE PUBBLICHE ELETTIVE - ART. 38 DELLA LEGGE N. 488/1999')"
        sql = sql & vbCrLf & ", ('CPE8','INPS','AAAA',0,0,'1 Obbligatorio', 0, 'CONTRIBUTI A FAVORE DEI LAVORATORI DIPENDENTI ISCRITTI AL FONDO FERROVIE DELLO STATO, IN ASPETTATIVA PER CARICHE PUBBLICHE ELETTIVE - ART. 38 DELLA LEGGE N. 488/1999')"
        sql = sql & vbCrLf & ", ('GA01','Erario','AAAA',1,0,'1 Obbligatorio', 0, 'CONTRIBUTO UNIFICATO PER I RICORSI PROMOSSI DINANZI AL GIUDICE AMMINISTRATIVO')" 'CODICE AGGIUNTO IN ADE
        sql = sql & vbCrLf & ", ('GA02','Erario','AAAA',1,0,'1 Obbligatorio', 0, 'CONTRIBUTO UNIFICATO PER I RICORSI INCIDENTALI DINANZI AL GIUDICE AMMINISTRATIVO')" 'CODICE AGGIUNTO IN ADE
        sql = sql & vbCrLf & ", ('GA03','Erario','AAAA',1,0,'1 Obbligatorio', 0, 'CONTRIBUTO UNIFICATO PER I MOTIVI AGGIUNTI A RICORSI PROMOSSI  DINANZI AL GIUDICE AMMINISTRATIVO')" 'CODICE AGGIUNTO IN ADE
        sql = sql & vbCrLf & ", ('GA04','Erario','AAAA',1,0,'1 Obbligatorio', 0, 'CONTRIBUTO UNIFICATO PER I RICORSI STRAORDINARI AL PRESIDENTE DELLA REPUBBLICA')" 'CODICE AGGIUNTO IN ADE
        sql = sql & vbCrLf & ", ('GA05','Erario','AAAA',1,0,'1 Obbligatorio', 0, 'CONTRIBUTO UNIFICATO PER I RICORSI STRAORDINARI AL PRESIDENTE DELLA REGIONE SICILIANA')" 'CODICE AGGIUNTO IN ADE
        sql = sql & vbCrLf & ", ('GA0S','Erario','AAAA',1,0,'1 Obbligatorio', 0, 'CONTRIBUTO UNIFICATO GIUSTIZIA AMMINISTRATIVA – SANZIONE - ARTICOLO 16, COMMA 1-BIS, DEL D.P.R. N. 115/2002')" 'CODICE AGGIUNTO IN ADE
        sql = sql & vbCrLf & ", ('GA0T','Erario','AAAA',1,0,'1 Obbligatorio', 0, 'CONTRIBUTO UNIFICATO A SEGUITO DI INVITO AL PAGAMENTO DA PARTE DELLA GIUSTIZIA AMMINISTRATIVA – ARTICOLO 248 DEL D.P.R. N. 115/2002')" 'CODICE AGGIUNTO IN ADE
        sql = sql & vbCrLf & ", ('GA0Z','Erario','AAAA',1,0,'1 Obbligatorio', 0, 'CONTRIBUTO UNIFICATO GIUSTIZIA AMMINISTRATIVA – INTERESSI - ARTICOLO 16, COMMA 1, DEL D.P.R. N. 115/2002')" 'CODICE AGGIUNTO IN ADE
        sql = sql & vbCrLf & ", ('LIFA','Erario','AAAA',1,0,'3 Non compilare', 0, 'FINANZIAMENTO DEL  LIBRETTO DI FAMIGLIA PER L`ACCESSO A  PRESTAZIONI DI LAVORO OCCASIONALE ART.54-BIS-DL.50/2017')"
        ' 'MA11' to 'MA13' are the only rows that use TipoTributo 'Demanio Marittimo' and the '6
        ' ID Concessione Demaniale' label, each with flags 1,0. No row in the statement uses a
        ' label starting with 5.
        sql = sql & vbCrLf & ", ('MA11','Demanio Marittimo','AAAA',1,0,'6 ID Concessione Demaniale', 0, 'CANONI DERIVANTI DALL’USO DI BENI DEMANIALI MARITTIMI -DECRETO LEGGE 5 OTTOBRE 1993, N. 400, E SUCCESSIVE MODIFICAZIONI')" 'CODICE AGGIUNTO IN ADE
        sql = sql & vbCrLf & ", ('MA12','Demanio Marittimo','AAAA',1,0,'6 ID Concessione Demaniale', 0, 'INDENNIZZI DOVUTI IN CASO DI OCCUPAZIONE ABUSIVA DI BENI DEL DEMANIO MARITTIMO E REALIZZAZIONE SUI BENI DEMANIALI MARITTIMI DI OPERE INAMOVIBILI IN DIFETTO ASSOLUTO DI TITOLO ABILITATIVO O IN PRESENZA DI TITOLO ABILITATIVO CHE PER IL SUO CONTENUTO È INCOMPATIBILE CON LA DESTINAZIONE E DISCIPLINA DEL BENE DEMANIALE AI SENSI DELLA NORMATIVA VIGENTE')" 'CODICE AGGIUNTO IN ADE
        sql = sql & vbCrLf & ", ('MA13','Demanio Marittimo','AAAA',1,0,'6 ID Concessione Demaniale', 0, 'QUOTA DI CANONI DEMANIALI MARITTIMI DI SPETTANZA REGIONALE - ARTICOLO 3, COMMA 1, DEL DECRETO LEGGE 5 OTTOBRE 1993, N. 400, E SUCCESSIVE MODIFICAZIONI')" 'CODICE AGGIUNTO IN ADE
        sql = sql & vbCrLf & ", ('MB00','Erario','AAAA',0,0,'3 Non compilare', 0, 'RIVERSAMENTI INTERMEDIARI - IMPOSTA DI BOLLO')" 'CODICE AGGIUNTO IN ADE
        sql = sql & vbCrLf & ", ('MB03','Erario','AAAA',0,0,'3 Non compilare', 0, 'RIVERSAMENTI INTERMEDIARI - IMPOSTA DI BOLLO - BOLZANO')" 'CODICE AGGIUNTO IN ADE
        sql = sql & vbCrLf & ", ('MB07','Erario','AAAA',0,0,'3 Non compilare', 0, 'RIVERSAMENTI INTERMEDIARI - IMPOSTA DI BOLLO - FVG')" 'CODICE AGGIUNTO IN ADE
        sql = sql & vbCrLf & ", ('MB15','Erario','AAAA',0,0,'3 Non compilare', 0, 'RIVERSAMENTI INTERMEDIARI - IMPOSTA DI BOLLO - SARDEGNA')" 'CODICE AGGIUNTO IN ADE
        sql = sql & vbCrLf & ", ('MB16','Erario','AAAA',0,0,'3 Non compilare', 0, 'RIVERSAMENTI INTERMEDIARI - IMPOSTA DI BOLLO - SICILIA')" 'CODICE AGGIUNTO IN ADE
        sql = sql & vbCrLf & ", ('MB18','Erario','AAAA',0,0,'3 Non compilare', 0, 'RIVERSAMENTI INTERMEDIARI - IMPOSTA DI BOLLO - TRENTO')" 'CODICE AGGIUNTO IN ADE
        sql = sql & vbCrLf & ", ('MB20','Erario','AAAA',0,0,'3 Non compilare', 0, 'RIVERSAMENTI INTERMEDIARI - IMPOSTA DI BOLLO - VALLE D`AOSTA')" 'CODICE AGGIUNTO IN ADE
        ' 'MSER' and 'NRPP' are standalone codes made only of letters, which the column accepts
        ' because Tributo is always passed as a quoted string.
        sql = sql & vbCrLf & ", ('MSER','Erario','AAAA',0,0,'3 Non compilare', 0, 'MARCA SERVIZI')" 'CODICE AGGIUNTO IN ADE
        sql = sql & vbCrLf & ", ('NRPP','Erario','AAAA',0,0,'3 Non compilare', 0, 'IMPOSTA SOSTITUTIVA DELL` IRPEF - NUOVI RESIDENTI-ART.24-BIS, COMMA 2, DEL T.U.I.R.')" 'CODICE AGGIUNTO IN ADE
        ' The P-series rows are typed 'INPDAP' and come in seven pairs, one code ending in 36 and
        ' one ending in 38 for each fund named in the description. All are '1 Obbligatorio' with
        ' flags 0,0.
        sql = sql & vbCrLf & ", ('P136','INPDAP','AAAA',0,0,'1 Obbligatorio', 0, 'CASSA C.T.P.S. - CONTRIBUZIONE AGGIUNTIVA SINDACALE')" 'CODICE AGGIUNTO IN ADE
        sql = sql & vbCrLf & ", ('P138','INPDAP','AAAA',0,0,'1 Obbligatorio', 0, 'CASSA C.T.P.S. - CONTRIBUZIONE FIGURATIVA PER CARICHE ELETTIVE')" 'CODICE AGGIUNTO IN ADE
        sql = sql & vbCrLf & ", ('P236','INPDAP','AAAA',0,0,'1 Obbligatorio', 0, 'CASSA C.P.D.E.L. - CONTRIBUZIONE AGGIUNTIVA SINDACALE')" 'CODICE AGGIUNTO IN ADE
        sql = sql & vbCrLf & ", ('P238','INPDAP','AAAA',0,0,'1 Obbligatorio', 0, 'CASSA C.P.D.E.L. - CONTRIBUZIONE FIGURATIVA PER CARICHE ELETTIVE')" 'CODICE AGGIUNTO IN ADE
        sql = sql & vbCrLf & ", ('P336','INPDAP','AAAA',0,0,'1 Obbligatorio', 0, 'CASSA C.P.I. - CONTRIBUZIONE AGGIUNTIVA SINDACALE')" 'CODICE AGGIUNTO IN ADE
        sql = sql & vbCrLf & ", ('P338','INPDAP','AAAA',0,0,'1 Obbligatorio', 0, 'CASSA C.P.I. - CONTRIBUZIONE FIGURATIVA PER CARICHE ELETTIVE')" 'CODICE AGGIUNTO IN ADE
        sql = sql & vbCrLf & ", ('P436','INPDAP','AAAA',0,0,'1 Obbligatorio', 0, 'CASSA C.P.U.G. - CONTRIBUZIONE AGGIUNTIVA SINDACALE')" 'CODICE AGGIUNTO IN ADE
        sql = sql & vbCrLf & ", ('P438','INPDAP','AAAA',0,0,'1 Obbligatorio', 0, 'CASSA C.P.U.G. - CONTRIBUZIONE FIGURATIVA PER CARICHE ELETTIVE')" 'CODICE AGGIUNTO IN ADE
        sql = sql & vbCrLf & ", ('P536','INPDAP','AAAA',0,0,'1 Obbligatorio', 0, 'CASSA C.P.S. - CONTRIBUZIONE AGGIUNTIVA SINDACALE')" 'CODICE AGGIUNTO IN ADE
        sql = sql & vbCrLf & ", ('P538','INPDAP','AAAA',0,0,'1 Obbligatorio', 0, 'CASSA C.P.S. - CONTRIBUZIONE FIGURATIVA PER CARICHE ELETTIVE')" 'CODICE AGGIUNTO IN ADE
        sql = sql & vbCrLf & ", ('P836','INPDAP','AAAA',0,0,'1 Obbligatorio', 0, 'ENPDEP - CONTRIBUZIONE AGGIUNTIVA SINDACALE')" 'CODICE AGGIUNTO IN ADE
        sql = sql & vbCrLf & ", ('P838','INPDAP','AAAA',0,0,'1 Obbligatorio', 0, 'ENPDEP - CONTRIBUZIONE FIGURATIVA PER CARICHE ELETTIVE')" 'CODICE AGGIUNTO IN ADE
        sql = sql & vbCrLf & ", ('P936','INPDAP','AAAA',0,0,'1 Obbligatorio', 0, 'CASSA UNICA DEL CREDITO - CONTRIBUZIONE AGGIUNTIVA SINDACALE')" 'CODICE AGGIUNTO IN ADE
        sql = sql & vbCrLf & ", ('P938','INPDAP','AAAA',0,0,'1 Obbligatorio', 0, 'CASSA UNICA DEL CREDITO - CONTRIBUZIONE FIGURATIVA PER CARICHE ELETTIVE')" 'CODICE AGGIUNTO IN ADE
        ' 'RECT' and 'REDT' sit side by side but have different labels: 'RECT' is '3 Non
        ' compilare' while 'REDT' is '1 Obbligatorio'.
        sql = sql & vbCrLf & ", ('RECT','Erario','AAAA',0,0,'3 Non compilare', 0, 'CITTADINI STRANIERI  CONTRIBUTO FORFETTARIO 130 EURO - ART. 103, COMMA 2, D.L. N. 34/2020')" 'CODICE AGGIUNTO IN ADE
        sql = sql & vbCrLf & ", ('REDT','Erario','AAAA',0,0,'1 Obbligatorio', 0, 'DATORI DI LAVORO - CONTRIBUTO FORFETTARIO 500 EURO - ART. 103, COMMA 1, D.L. N. 34/2020')" 'CODICE AGGIUNTO IN ADE
        sql = sql & vbCrLf & ", ('SAMM','INPS','AAAA',0,0,'1 Obbligatorio', 0, 'SANZ. AMM.ART.2 C1 BIS,DL 12-9-83 N 463, CONV.MODIF L.11-11-983,N.638')" 'CODICE AGGIUNTO IN ADE
        sql = sql & vbCrLf & ", ('T89T','Erario','AAAA',1,0,'3 Non compilare', 0, 'RIMBORSI SPESE DOVUTI PER OPERAZIONI EFFETTUATE PRESSO GLI SPORTELLI DEGLI UFFICI PROVINCIALI - TERRITORIO')" 'CODICE AGGIUNTO IN ADE
        sql = sql & vbCrLf & ", ('T90T','Erario','AAAA',1,0,'3 Non compilare', 0, 'RIMBORSI SPESE PER RILASCIO MAPPE E PLANIMETRIE SU SUPPORTO INFORMATICO')" 'CODICE AGGIUNTO IN ADE
        sql = sql & vbCrLf & ", ('T91T','Erario','AAAA',1,0,'3 Non compilare', 0, 'IMPOSTA DI BOLLO DOVUTA IN RELAZIONE ALLE OPERAZIONI EFFETTUATE PRESSO GLI SPORTELLI DEGLI UFFICI PROVINCIALI - TERRITORIO')" 'CODICE AGGIUNTO IN ADE
        ' 'T92T' and 'T93T' are the only '1 Obbligatorio' rows in the 'T89T' to 'T99T' block; the
        ' rest are '3 Non compilare'. Characters such as Î and Ÿ in these descriptions are
        ' appended by this code unchanged.
        sql = sql & vbCrLf & ", ('T92T','Erario','AAAA',1,0,'1 Obbligatorio', 0, 'IMPOSTA IPOTECARIA DOVUTA PER LA PRESENTAZIONE DELLE FORMALITÎ IPOTECARIE PRESSO I REPARTI DI PUBBLICITÎ IMMOBILIARE E RELATIVI INTERESSI')" 'CODICE AGGIUNTO IN ADE
        sql = sql & vbCrLf & ", ('T93T','Erario','AAAA',1,0,'1 Obbligatorio', 0, 'TASSE IPOTECARIE DOVUTE PER LA PRESENTAZIONE DELLE FORMALITÎ IPOTECARIE, NONCHŸ PER LA RICHIESTA DI CERTIFICAZIONI E COPIE DI ATTI E RELATIVI INTERESSI')" 'CODICE AGGIUNTO IN ADE
        sql = sql & vbCrLf & ", ('T94T','Erario','AAAA',1,0,'3 Non compilare', 0, 'SANZIONI PER RAVVEDIMENTO OPEROSO CORRELATE ALLA RITARDATA PRESENTAZIONE DELLE FORMALITÎ NEI REGISTRI IMMOBILIARI')" 'CODICE AGGIUNTO IN ADE
        sql = sql & vbCrLf & ", ('T95T','Erario','AAAA',1,0,'3 Non compilare', 0, 'VENDITA MAPPE')" 'CODICE AGGIUNTO IN ADE
        sql = sql & vbCrLf & ", ('T96T','Erario','AAAA',1,0,'3 Non compilare', 0, 'RIMBORSI SPESE PER VERIFICHE STRAORDINARIE')" 'CODICE AGGIUNTO IN ADE
        sql = sql & vbCrLf & ", ('T97T','Erario','AAAA',1,0,'3 Non compilare', 0, 'RECUPERO SPESE PER VOLTURE CATASTALI FATTE DALL`UFFICIO')" 'CODICE AGGIUNTO IN ADE
        sql = sql & vbCrLf & ", ('T98T','Erario','AAAA',1,0,'3 Non compilare', 0, 'TRIBUTI SPECIALI CATASTALI DOVUTI PER GLI ADEMPIMENTI CONNESSI ALLAGGIORNAMENTO DEI CATASTI E DELLANAGRAFE TRIBUTARIA, NONCHŸ PER LA RICHIESTA DI CERTIFICAZIONI, COPIE ED ESTRATTI CATASTALI E RELATIVI INTERESSI')" 'CODICE AGGIUNTO IN ADE
        sql = sql & vbCrLf & ", ('T99T','Erario','AAAA',1,0,'3 Non compilare', 0, 'SANZIONI PER RAVVEDIMENTO OPEROSO CORRELATE ALLA RITARDATA PRESENTAZIONE DEGLI ATTI DI AGGIORNAMENTO CATASTALE')" 'CODICE AGGIUNTO IN ADE
        ' 'TA07' and 'TA15' use the 07 and 15 suffixes seen in the regional families above, but
        ' only these two exist for TA. 'TABB' and 'TABF' share the TA prefix with letters in place
        ' of digits.
        sql = sql & vbCrLf & ", ('TA07','Erario','AAAA',0,0,'3 Non compilare', 0, 'RIVERSAMENTO TELEMATICO BOLLO AUTO TRAMITE I24 - REGIONE FRIULI V.G.')" 'CODICE AGGIUNTO IN ADE
        sql = sql & vbCrLf & ", ('TA15','Erario','AAAA',0,0,'3 Non compilare', 0, 'RIVERSAMENTO TELEMATICO DEL BOLLO AUTO TRAMITE I24 - REGIONE SARDEGNA')" 'CODICE AGGIUNTO IN ADE
        sql = sql & vbCrLf & ", ('TABB','Erario','AAAA',0,0,'3 Non compilare', 0, 'COMMISSIONI RISCOSSIONE BOLLO')" 'CODICE AGGIUNTO IN ADE
        ' This is the last tuple. It must not be followed by a comma, since the statement ends
        ' here. A row appended after it must begin with ', (' like the rows above.
        sql = sql & vbCrLf & ", ('TABF','Erario','AAAA',0,0,'3 Non compilare', 0, 'COMMISSIONI PER RIVERSAMENTO INTERMEDIARI')" 'CODICE AGGIUNTO IN ADE

        ' The complete statement goes to cn.Execute in one call. Nothing before this line touches
        ' the database, so an error while the string is being built cannot leave rows from this
        ' procedure half-written.
        cn.Execute(sql)

        ' Exit Sub keeps a successful run from falling through into the Errore block. Without it,
        ' the error-handling lines would also run after every successful load.
        Exit Sub
' Reached only through the On Error GoTo set at the top of the procedure.
Errore:
        ' sql is never cleared after it is built, so the text passed on here is the statement that
        ' was sent, or the part built so far if the error came earlier.
        ModuliUniversali.SalvaInTxtComando(sql)
        ' Resume Next continues at the statement after the one that failed. When cn.Execute fails,
        ' that is Exit Sub, so the procedure returns normally and the caller sees no error. An
        ' error raised inside this handler, for example by SalvaInTxtComando, is not caught by the
        ' same handler and goes to the caller.
        Resume Next

    End Sub


End Module
