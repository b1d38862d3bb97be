' Fills the F24 payment-code table F24_TabVersamenti from a list fixed in the source. The method
' writes a column list into sql, then appends one parenthesised tuple per code, and passes the
' finished text to cn.Execute as a single statement. Each tuple holds a code, the receiving body,
' the year text, two 0/1 flags, an identifier rule, an AnnoMax flag and a description. Neither sql
' nor cn is declared in this method. sql must start from the assignment at the top, and Execute
' must come after the last append.
Partial Module AgenziaDelleEntrateDati
    ''' <summary>
    ''' Loads every F24 payment code in one INSERT. Nothing here checks whether a code is already in
    ''' F24_TabVersamenti. Running it a second time either adds the rows again or fails, depending
    ''' on the table's constraints. A failure ends up in the text log, not with the caller.
    ''' </summary>
    Public Sub CaricaTabellaVersamenti()
        ' Any runtime error jumps to the handler below, which logs and then resumes. No error ever
        ' reaches the caller, so the caller cannot tell whether the table was filled.
        On Error GoTo ERR_CaricaTabellaVersamenti

        ' The statement is built in sql by appending, and the handler logs that same variable. If
        ' sql were reset or reused before cn.Execute, the log would not hold the statement that
        ' failed.
        sql = "INSERT INTO F24_TabVersamenti ("
        ' Each fragment starts with vbCrLf, so the statement and its logged copy have one column
        ' or one row per line. The line breaks are only whitespace to the SQL parser.
        sql &= vbCrLf & " Tributo "
        ' TipoTributo is the second value of each tuple. Most rows give 'Erario'. The other bodies
        ' first appear at 752T (A.G.C.M.), CFAS (INPS), MA11 (Demanio Marittimo) and P136
        ' (INPDAP), so the rows for one body can be spread over separate parts of this list.
        sql &= vbCrLf & ", TipoTributo"
        ' AnnoRif is the third value and is written as the quoted text 'AAAA'. The column
        ' therefore receives a four-letter string, not a numeric year, and anything that reads it
        ' back gets that text.
        sql &= vbCrLf & ", AnnoRif"
        ' CodUff_SiNo and CodAtto_SiNo are 0/1 flags, not Yes/No strings. In this list every row
        ' with CodAtto_SiNo = 1 also has CodUff_SiNo = 1, but some rows have 1,0 (for example
        ' A201, GA01, MA11).
        sql &= vbCrLf & ", CodUff_SiNo "
        ' CodAtto_SiNo is the fifth value. Read the fourth and fifth values as a pair (office,
        ' deed): '1500' has 0,0, 'A201' has 1,0 and '7497' has 1,1.
        sql &= vbCrLf & ", CodAtto_SiNo "
        ' ELEMENTI_IDENTIFICATIVI is stored as text that starts with a digit and then a label: '1
        ' Obbligatorio', '2 Facoltativo', '3 Non compilare', '4 ID Telematico', '6 ID Concessione
        ' Demaniale'. No row here uses a 5. New rows should copy one of these strings exactly,
        ' including the space after the digit.
        sql &= vbCrLf & ", ELEMENTI_IDENTIFICATIVI "
        ' AnnoMax is 0 or 1. It is 1 only for codes 1501–1504 and 3364–3366 and 0 for all others.
        sql &= vbCrLf & ", AnnoMax "
        ' Descrizione is the last value, so the long free text always closes a tuple. Commas
        ' inside it, as in 'ART. 1, COMMA 692', sit inside the quotes and do not start a new
        ' value. Only the commas outside quoted strings separate columns.
        sql &= vbCrLf & ", Descrizione"
        ' The VALUES list must keep the column order given above: code, receiving body, year
        ' format, office flag, deed flag, identifier rule, AnnoMax, description. A value out of
        ' place goes into the wrong column or fails on type.
        sql &= vbCrLf & ") VALUES "
        ' Worked mapping for the first row: Tributo '1500', TipoTributo 'Erario', AnnoRif 'AAAA',
        ' CodUff_SiNo 0, CodAtto_SiNo 0, ELEMENTI_IDENTIFICATIVI '3 Non compilare', AnnoMax 0,
        ' then the description. Every row in this list uses 'AAAA' for AnnoRif.
        sql &= vbCrLf & "('1500','Erario','AAAA',0,0,'3 Non compilare', 0, 'LOCAZIONE E AFFITTO DI BENI IMMOBILI – IMPOSTA DI REGISTRO PER PRIMA REGISTRAZIONE')"
        ' Only the first row has no leading comma. Every later row starts with ", (" so rows can
        ' be added, removed or reordered without touching the one before. Moving a row above this
        ' first one means moving the missing comma as well.
        sql &= vbCrLf & ", ('1501','Erario','AAAA',0,0,'4 ID Telematico', 1, 'LOCAZIONE E AFFITTO DI BENI IMMOBILI – IMPOSTA DI REGISTRO PER ANNUALITÀ SUCCESSIVE')"
        ' 1502 to 1504 repeat the 1501 settings exactly: flags 0,0, rule '4 ID Telematico' and
        ' AnnoMax 1. They differ only in code and description, so these four rows move together if
        ' any of those settings changes.
        sql &= vbCrLf & ", ('1502','Erario','AAAA',0,0,'4 ID Telematico', 1, 'LOCAZIONE E AFFITTO DI BENI IMMOBILI – IMPOSTA DI REGISTRO PER CESSIONI DEL CONTRATTO')"
        sql &= vbCrLf & ", ('1503','Erario','AAAA',0,0,'4 ID Telematico', 1, 'LOCAZIONE E AFFITTO DI BENI IMMOBILI – IMPOSTA DI REGISTRO PER RISOLUZIONI DEL CONTRATTO')"
        sql &= vbCrLf & ", ('1504','Erario','AAAA',0,0,'4 ID Telematico', 1, 'LOCAZIONE E AFFITTO DI BENI IMMOBILI – IMPOSTA DI REGISTRO PER PROROGHE DEL CONTRATTO')"
        ' From 1505 the rule drops to '2 Facoltativo' and AnnoMax returns to 0, although the code
        ' prefix 150 is unchanged. The identifier rule and AnnoMax are therefore set row by row
        ' and cannot be worked out from the code.
        sql &= vbCrLf & ", ('1505','Erario','AAAA',0,0,'2 Facoltativo', 0, 'LOCAZIONE E AFFITTO DI BENI IMMOBILI - IMPOSTA DI BOLLO')"
        sql &= vbCrLf & ", ('1506','Erario','AAAA',0,0,'2 Facoltativo', 0, 'LOCAZIONE E AFFITTO DI BENI IMMOBILI - TRIBUTI SPECIALI E COMPENSI')"
        ' 1507 and 1508 use '3 Non compilare', while 1509 to 1511 go back to '4 ID Telematico'
        ' with AnnoMax 0. So '4 ID Telematico' does not imply AnnoMax 1. Only 1501 to 1504 combine
        ' the two.
        sql &= vbCrLf & ", ('1507','Erario','AAAA',0,0,'3 Non compilare', 0, 'LOCAZIONE E AFFITTO DI BENI IMMOBILI - SANZIONI DA RAVVEDIMENTO PER TARDIVA PRIMA REGISTRAZIONE')"
        sql &= vbCrLf & ", ('1508','Erario','AAAA',0,0,'3 Non compilare', 0, 'LOCAZIONE E AFFITTO DI BENI IMMOBILI – INTERESSI DA RAVVEDIMENTO PER TARDIVA PRIMA REGISTRAZIONE')"
        ' 1509 and 1510 are a penalty and interest pair, just as 1507 and 1508 are. The two pairs
        ' still differ in rule, '4 ID Telematico' against '3 Non compilare', so the rule of one
        ' pair cannot be copied from the other.
        sql &= vbCrLf & ", ('1509','Erario','AAAA',0,0,'4 ID Telematico', 0, 'LOCAZIONE E AFFITTO DI BENI IMMOBILI - SANZIONI DA RAVVEDIMENTO PER TARDIVO VERSAMENTO DI ANNUALITÀ E ADEMPIMENTI SUCCESSIVI')"
        sql &= vbCrLf & ", ('1510','Erario','AAAA',0,0,'4 ID Telematico', 0, 'LOCAZIONE E AFFITTO DI BENI IMMOBILI – INTERESSI DA RAVVEDIMENTO PER TARDIVO VERSAMENTO DI ANNUALITÀ E ADEMPIMENTI SUCCESSIVI')"
        sql &= vbCrLf & ", ('1511','Erario','AAAA',0,0,'4 ID Telematico', 0, 'LOCAZIONE E AFFITTO DI BENI IMMOBILI - SANZIONE PER MANCATA COMUNICAZIONE DI PROROGA O RISOLUZIONE DEL CONTRATTO SOGGETTO A CEDOLARE SECCA')"
        ' 171S and 171T differ only in the last letter. In their descriptions, S goes with the
        ' Regione Siciliana and T with the rest of the national territory. The same S/T split
        ' appears again at 941S and 941T.
        sql &= vbCrLf & ", ('171S','Erario','AAAA',0,0,'3 Non compilare', 0, 'RIVERSAMENTO DA PARTE DEGLI INTERMEDIARI DELLE SOMME RISCOSSE NEL TERRITORIO DELLA REGIONE SICILIANA A TITOLO DI CONTRIBUTO UNIFICATO PER IL PROCESSO TRIBUTARIO E DEI RELATIVI INTERESSI')"
        ' '171T' comes before '1853' because the codes are compared as text and '7' < '8' at the
        ' second character. The trailing letter only decides the order against another 171 code,
        ' where 'S' < 'T'.
        sql &= vbCrLf & ", ('171T','Erario','AAAA',0,0,'3 Non compilare', 0, 'RIVERSAMENTO DA PARTE DEGLI INTERMEDIARI DELLE SOMME RISCOSSE NEL RESTANTE TERRITORIO NAZIONALE A TITOLO DI CONTRIBUTO UNIFICATO PER IL PROCESSO TRIBUTARIO E DEI RELATIVI INTERESSI')"
        ' A plain ' inside a description would close the SQL string literal. So the descriptions
        ' use a backtick (DELL`IRPEF), a typographic ’ (ALL’ARTICOLO), or leave the apostrophe out
        ' (LADESIONE). A plain apostrophe would have to be doubled as ''.
        sql &= vbCrLf & ", ('1853','Erario','AAAA',0,0,'1 Obbligatorio', 0, 'IMPOSTA SOSTITUTIVA DELL`IRPEF E DELLE RELATIVE  ADDIZIONALI - ATTIVITA` DI RACCOLTA PRODOTTI SELVATICI NON LEGNOSI DI CUI ALLA CLASSE ATECO 02.30 E DELLE PIANTE OFFICINALI SPONTANEE - ART. 1, COMMA 692, DELLA LEGGE 30/12/2018, N. 145')"
        sql &= vbCrLf & ", ('1860','Erario','AAAA',0,0,'2 Facoltativo', 0, 'IMPORTO DOVUTO (10 PER CENTO) PER LADESIONE AL REGIME AGEVOLATO DI CUI ALLART. 5, CO. 2-BIS, LETT. A), DEL DL N. 34 DEL 2019')"
        ' 1860 and 1861 share every setting and differ only in the percentage written in the
        ' description, 10 against 5. No column holds that percentage as a number.
        sql &= vbCrLf & ", ('1861','Erario','AAAA',0,0,'2 Facoltativo', 0, 'IMPORTO DOVUTO (5 PER CENTO) PER LADESIONE AL REGIME AGEVOLATO DI CUI ALLART. 5, CO. 2-BIS, LETT. B), DEL DL N. 34 DEL 2019')"
        ' The 1900 and 8935 descriptions each end with a blank just before the closing quote. An
        ' exact match on either description has to include that blank.
        sql &= vbCrLf & ", ('1900','Erario','AAAA',0,0,'1 Obbligatorio', 0, 'CONTRIBUTO SPORTIVI PROFESSIONISTI IMPATRIATI - ADESIONE AL REGIME AGEVOLATO DI CUI ALL’ARTICOLO 16, COMMA 5-QUATER, DEL D.LGS. N. 147 DEL 2015 ')"
        ' 1930 and 1932 differ only by the closing '- AEROTAXI'. Together with 1931, 3370, 3379
        ' and 8935 to 8937 they cite D.L. 201/2011, so related rows sit far apart when the list is
        ' read in code order.
        sql &= vbCrLf & ", ('1930','Erario','AAAA',0,0,'1 Obbligatorio', 0, 'INTERESSI SUL RAVVEDIMENTO DI CUI ALL`ARTICOLO 13 DEL D.LGS. 472/1997 - ART. 16, COMMA 15-BIS, D.L. 201/2011')"
        ' The 1931 description uses both a hyphen and an en dash ('–') as separators, and many
        ' other rows do the same. A search or split on ' - ' will miss the parts joined by '–'.
        sql &= vbCrLf & ", ('1931','Erario','AAAA',0,0,'1 Obbligatorio', 0, 'TASSA SULLE UNITÀ DA DIPORTO - ART. 16, COMMA 2, D.L. 201/2011 – INTERESSI')"
        sql &= vbCrLf & ", ('1932','Erario','AAAA',0,0,'1 Obbligatorio', 0, 'INTERESSI SUL RAVVEDIMENTO DI CUI ALL`ARTICOLO 13 DEL D.LGS. 472/1997 - ART. 16, COMMA 15-BIS, D.L. 201/2011 - AEROTAXI')"
        sql &= vbCrLf & ", ('2600','Erario','AAAA',0,0,'1 Obbligatorio', 0, 'RESTITUZIONE, DA PARTE DELLE PP.AA., DEL CREDITO UTILIZZATO IN COMPENSAZIONE ART.7, C. 2 - DECRETO DEL MEF 14.01.2014')"
        ' Here AnnoMax 1 goes with '1 Obbligatorio', whereas in 1501 to 1504 it goes with '4 ID
        ' Telematico'. The same tax comes back at A500 to A502, where the descriptions add 'ATTO
        ' DI ACCERTAMENTO' and the settings become flags 1,1, rule '3 Non compilare' and AnnoMax
        ' 0.
        sql &= vbCrLf & ", ('3364','Erario','AAAA',0,0,'1 Obbligatorio', 1, 'ADDIZIONALE ERARIALE ALLA TASSA AUTOMOBILISTICA - ART. 23, C. 21, D.L. 98/2011')"
        sql &= vbCrLf & ", ('3365','Erario','AAAA',0,0,'1 Obbligatorio', 1, 'ADDIZIONALE ERARIALE ALLA TASSA AUTOMOBILISTICA - ART. 23, C. 21, D.L. 98/2011 - SANZIONE')"
        sql &= vbCrLf & ", ('3366','Erario','AAAA',0,0,'1 Obbligatorio', 1, 'ADDIZIONALE ERARIALE ALLA TASSA AUTOMOBILISTICA - ART. 23, C. 21, D.L. 98/2011 - INTERESSI')"
        sql &= vbCrLf & ", ('3368','Erario','AAAA',0,0,'1 Obbligatorio', 0, 'IMPOSTA ERARIALE SUGLI AEROMOBILI PRIVATI DI CUI ALL`ART. 16, COMMA 11 E 15 BIS - D.L. 201/2011, CONV, CON MODIF., LEGGE N. 214/2011')"
        ' Accented letters such as À and È are written straight into the literals. Whether they
        ' come back unchanged depends on the type of the column that stores the description.
        sql &= vbCrLf & ", ('3370','Erario','AAAA',0,0,'1 Obbligatorio', 0, 'TASSA SULLE UNITÀ DA DIPORTO - ART. 16, COMMA 2, D.L. 201/2011')"
        ' 3379, together with 1932 and 8937 (both ending '- AEROTAXI'), makes up a separate
        ' aerotaxi set under D.L. 201/2011. All three rows use flags 0,0 and '1 Obbligatorio'.
        sql &= vbCrLf & ", ('3379','Erario','AAAA',0,0,'1 Obbligatorio', 0, 'IMPOSTA ERARIALE SUI VOLI DEI PASSEGGERI DI AEROTAXI DI CUI ALL`ART. 16, COMMA 10-BIS, D.L. 201/2011')"
        sql &= vbCrLf & ", ('3500','Erario','AAAA',0,0,'1 Obbligatorio', 0, 'ECOTASSA - IMPOSTA PER L`ACQUISTO E L`IMMATRICOLAZIONE IN ITALIA DI VEICOLI DI CATEGORIA M1 CON EMISSIONI ECCEDENTI LA SOGLIA DI 160 CO2 G/KM - ARTICOLO 1, COMMA 1042, DELLA LEGGE N. 145 DEL 2018')"
        ' 6044 falls between 3500 and 6201 under text ordering. '3' < '6' at the first character
        ' puts it after 3500, and '0' < '2' at the second character puts it before 6201.
        sql &= vbCrLf & ", ('6044','Erario','AAAA',0,0,'1 Obbligatorio', 0, 'VERSAMENTO IVA - IMMISSIONE IN CONSUMO DEI PRODOTTI DAL DEPOSITO FISCALE O ESTRAZIONE DAL DEPOSITO DI UN DESTINATARIO REGISTRATO - ART. 1, COMMA 937, LEGGE N. 205/2017')"
        ' Trailing and doubled spaces inside the quotes are part of the stored description.
        ' Comparing these rows by description would need to allow for them.
        sql &= vbCrLf & ", ('6201','Erario','AAAA',0,0,'1 Obbligatorio', 0, 'VERSAMENTO IVA  IMMATRICOLAZIONE AUTO UE - MESE GENNAIO  ')"
        ' Within 6201 to 6212 the last two digits match the month named in the description. For
        ' example, 6203 is MARZO (03), 6209 is SETTEMBRE (09) and 6212 is DICEMBRE (12).
        sql &= vbCrLf & ", ('6202','Erario','AAAA',0,0,'1 Obbligatorio', 0, 'VERSAMENTO IVA IMMATRICOLAZIONE AUTO UE - MESE FEBBRAIO  ')"
        sql &= vbCrLf & ", ('6203','Erario','AAAA',0,0,'1 Obbligatorio', 0, 'VERSAMENTO IVA IMMATRICOLAZIONE AUTO UE - MESE MARZO     ')"
        sql &= vbCrLf & ", ('6204','Erario','AAAA',0,0,'1 Obbligatorio', 0, 'VERSAMENTO IVA IMMATRICOLAZIONE AUTO UE - MESE APRILE    ')"
        sql &= vbCrLf & ", ('6205','Erario','AAAA',0,0,'1 Obbligatorio', 0, 'VERSAMENTO IVA IMMATRICOLAZIONE AUTO UE - MESE MAGGIO    ')"
        sql &= vbCrLf & ", ('6206','Erario','AAAA',0,0,'1 Obbligatorio', 0, 'VERSAMENTO IVA IMMATRICOLAZIONE AUTO UE - MESE GIUGNO    ')"
        sql &= vbCrLf & ", ('6207','Erario','AAAA',0,0,'1 Obbligatorio', 0, 'VERSAMENTO IVA IMMATRICOLAZIONE AUTO UE - MESE LUGLIO    ')"
        sql &= vbCrLf & ", ('6208','Erario','AAAA',0,0,'1 Obbligatorio', 0, 'VERSAMENTO IVA IMMATRICOLAZIONE AUTO UE - MESE AGOSTO    ')"
        sql &= vbCrLf & ", ('6209','Erario','AAAA',0,0,'1 Obbligatorio', 0, 'VERSAMENTO IVA IMMATRICOLAZIONE AUTO UE - MESE SETTEMBRE ')"
        sql &= vbCrLf & ", ('6210','Erario','AAAA',0,0,'1 Obbligatorio', 0, 'VERSAMENTO IVA IMMATRICOLAZIONE AUTO UE - MESE OTTOBRE   ')"
        sql &= vbCrLf & ", ('6211','Erario','AAAA',0,0,'1 Obbligatorio', 0, 'VERSAMENTO IVA IMMATRICOLAZIONE AUTO - MESE NOVEMBRE     ')"
        sql &= vbCrLf & ", ('6212','Erario','AAAA',0,0,'1 Obbligatorio', 0, 'VERSAMENTO IVA IMMATRICOLAZIONE AUTO UE - MESE DICEMBRE  ')"
        ' In 6231 to 6234 the last digit is the quarter named in the description: 6231 PRIMO, 6232
        ' SECONDO, 6233 TERZO, 6234 QUARTO. The flags and rule match the monthly rows above.
        sql &= vbCrLf & ", ('6231','Erario','AAAA',0,0,'1 Obbligatorio', 0, 'VERSAMENTO INA IMMATRICOLAZIONE AUTO UE - PRIMO TRIMESTRE   ')"
        sql &= vbCrLf & ", ('6232','Erario','AAAA',0,0,'1 Obbligatorio', 0, 'VERSAMENTO IVA IMMATRICOLAZIONE AUTO  UE -SECONDO TRIMESTRE ')"
        sql &= vbCrLf & ", ('6233','Erario','AAAA',0,0,'1 Obbligatorio', 0, 'VERSAMENTO IVA IMMATRICOLAZIONE AUTO UE -TERZO TRIMESTRE    ')"
        sql &= vbCrLf & ", ('6234','Erario','AAAA',0,0,'1 Obbligatorio', 0, 'VERSAMENTO IVA IMMATRICOLAZIONE AUTO UE - QUARTO TRIMESTRE  ')"
        ' 6301 to 6312 follow the same month numbering as 6201 to 6212, for example 6304 APRILE
        ' and 6311 NOVEMBRE. They use rule '3 Non compilare', however, where the 62xx block uses
        ' '1 Obbligatorio'.
        sql &= vbCrLf & ", ('6301','Erario','AAAA',0,0,'3 Non compilare', 0, 'VERSAMENTO IVA - ESTRAZIONE BENI  DEPOSITO IVA - MESE GENNAIO - ARTICOLO 50-BIS, COMMA 6, D.L. N. 331/1993')"
        sql &= vbCrLf & ", ('6302','Erario','AAAA',0,0,'3 Non compilare', 0, 'VERSAMENTO IVA - ESTRAZIONE BENI  DEPOSITO IVA - MESE FEBBRAIO - ARTICOLO 50-BIS, COMMA 6, D.L. N. 331/1993')"
        sql &= vbCrLf & ", ('6303','Erario','AAAA',0,0,'3 Non compilare', 0, 'VERSAMENTO IVA - ESTRAZIONE BENI  DEPOSITO IVA - MESE MARZO - ARTICOLO 50-BIS, COMMA 6, D.L. N. 331/1993')"
        sql &= vbCrLf & ", ('6304','Erario','AAAA',0,0,'3 Non compilare', 0, 'VERSAMENTO IVA - ESTRAZIONE BENI  DEPOSITO IVA - MESE APRILE  - ARTICOLO 50-BIS, COMMA 6, D.L. N. 331/1993')"
        sql &= vbCrLf & ", ('6305','Erario','AAAA',0,0,'3 Non compilare', 0, 'VERSAMENTO IVA - ESTRAZIONE BENI  DEPOSITO IVA - MESE MAGGIO  - ARTICOLO 50-BIS, COMMA 6, D.L. N. 331/1993')"
        sql &= vbCrLf & ", ('6306','Erario','AAAA',0,0,'3 Non compilare', 0, 'VERSAMENTO IVA - ESTRAZIONE BENI  DEPOSITO IVA - MESE GIUGNO  - ARTICOLO 50-BIS, COMMA 6, D.L. N. 331/1993')"
        sql &= vbCrLf & ", ('6307','Erario','AAAA',0,0,'3 Non compilare', 0, 'VERSAMENTO IVA - ESTRAZIONE BENI  DEPOSITO IVA - MESE LUGLIO  - ARTICOLO 50-BIS, COMMA 6, D.L. N. 331/1993')"
        sql &= vbCrLf & ", ('6308','Erario','AAAA',0,0,'3 Non compilare', 0, 'VERSAMENTO IVA - ESTRAZIONE BENI  DEPOSITO IVA - MESE AGOSTO  - ARTICOLO 50-BIS, COMMA 6, D.L. N. 331/1993')"
        sql &= vbCrLf & ", ('6309','Erario','AAAA',0,0,'3 Non compilare', 0, 'VERSAMENTO IVA - ESTRAZIONE BENI  DEPOSITO IVA - MESE SETTEMBRE  - ARTICOLO 50-BIS, COMMA 6, D.L. N. 331/1993')"
        sql &= vbCrLf & ", ('6310','Erario','AAAA',0,0,'3 Non compilare', 0, 'VERSAMENTO IVA - ESTRAZIONE BENI  DEPOSITO IVA - MESE OTTOBRE   - ARTICOLO 50-BIS, COMMA 6, D.L. N. 331/1993')"
        sql &= vbCrLf & ", ('6311','Erario','AAAA',0,0,'3 Non compilare', 0, 'VERSAMENTO IVA - ESTRAZIONE BENI  DEPOSITO IVA - MESE NOVEMBRE - ARTICOLO 50-BIS, COMMA 6, D.L. N. 331/1993')"
        sql &= vbCrLf & ", ('6312','Erario','AAAA',0,0,'3 Non compilare', 0, 'VERSAMENTO IVA - ESTRAZIONE BENI  DEPOSITO IVA - MESE DICEMBRE  - ARTICOLO 50-BIS, COMMA 6, D.L. N. 331/1993')"
        ' From here to 7502, and later for A100–A138 and A500–A502, both office and deed flags are
        ' 1. These are the rows that ask for both codes.
        sql &= vbCrLf & ", ('7497','Erario','AAAA',1,1,'3 Non compilare', 0, 'CREDITO IVA UTILIZZATO IN COMPENSAZIONE IN VIOLAZIONE DELL’ARTICOLO 10 DEL D.L. 78/2009 – IMPOSTA')"
        ' 7497 to 7499 name the tax, the interest and the penalty in turn. The same three-way
        ' split recurs at 7500–7502, 8077–8079, 8084–8086 and twice in 8128–8133. Within each set
        ' the flags and rule are identical.
        sql &= vbCrLf & ", ('7498','Erario','AAAA',1,1,'3 Non compilare', 0, 'CREDITO IVA UTILIZZATO IN COMPENSAZIONE IN VIOLAZIONE DELL’ARTICOLO 10 DEL D.L. 78/2009 – INTERESSI')"
        ' 7499 ends with '- SANZIONE' using a hyphen, while 7497 and 7498 use an en dash before
        ' IMPOSTA and INTERESSI. The separators are mixed even inside a single three-row set.
        sql &= vbCrLf & ", ('7499','Erario','AAAA',1,1,'3 Non compilare', 0, 'CREDITO IVA UTILIZZATO IN COMPENSAZIONE IN VIOLAZIONE DELL’ARTICOLO 10 DEL D.L. 78/2009 - SANZIONE')"
        ' 7500 to 7502 keep flags 1,1 like 7497 to 7499, although their descriptions cover a
        ' different subject. The flag pair cannot be inferred from the wording of a description.
        sql &= vbCrLf & ", ('7500','Erario','AAAA',1,1,'3 Non compilare', 0, 'RECUPERO CONTRIBUTI A FONDO PERDUTO EROGATI DALLAGENZIA DELLE ENTRATE IN RELAZIONE ALLEMERGENZA COVID-19 - CONTRIBUTO')"
        sql &= vbCrLf & ", ('7501','Erario','AAAA',1,1,'3 Non compilare', 0, 'RECUPERO CONTRIBUTI A FONDO PERDUTO EROGATI DALLAGENZIA DELLE ENTRATE IN RELAZIONE ALLEMERGENZA COVID-19 - INTERESSI')"
        sql &= vbCrLf & ", ('7502','Erario','AAAA',1,1,'3 Non compilare', 0, 'RECUPERO CONTRIBUTI A FONDO PERDUTO EROGATI DALLAGENZIA DELLE ENTRATE IN RELAZIONE ALLEMERGENZA COVID-19 - SANZIONI')"
        ' TipoTributo holds the receiving body as free text. The spellings used in this list are
        ' 'Erario', 'A.G.C.M.', 'INPS', 'INPDAP' and 'Demanio Marittimo'. A new row for an
        ' existing body should reuse the same spelling so its rows share one value.
        sql &= vbCrLf & ", ('752T','A.G.C.M.','AAAA',0,0,'1 Obbligatorio', 0, 'SANZIONI AMMINISTRATIVE IRROGATE DALL`AUTORITA` GARANTE DELLA CONCORRENZA E DEL MERCATO')"
        ' 752T follows 7502 because both start with '75' and '0' < '2' at the third character.
        ' 753T, 760T and 761T then continue before 8077, since '7' < '8' at the first character.
        sql &= vbCrLf & ", ('753T','A.G.C.M.','AAAA',0,0,'1 Obbligatorio', 0, 'INTERESSI O MAGGIORAZIONI SU SANZIONI AMMINISTRATIVE PECUNIARIE IRROGATE DALL`AUTORITA` GARANTE DELLA CONCORRENZA E DEL MERCATO')"
        ' 'A.G.C.M.' is stored with its dots, so a filter on 'AGCM' does not match these rows. All
        ' four A.G.C.M. rows use flags 0,0 and '1 Obbligatorio'.
        sql &= vbCrLf & ", ('760T','A.G.C.M.','AAAA',0,0,'1 Obbligatorio', 0, 'SANZIONI AMMINISTRATIVE PECUNIARIE DI CUI AI DECRETI LEGISLATIVI N. 145 E N. 146 DEL 2 AGOSTO 2007, DI COMPETENZA DELL`AUTORITA` GARANTE DELLA CONCORRENZA E DEL MERCATO-ART.9, C. 1, DEL D.L. 30 DICEMBRE 2008, N. 207')"
        sql &= vbCrLf & ", ('761T','A.G.C.M.','AAAA',0,0,'1 Obbligatorio', 0, 'INTERESSI O MAGGIORAZIONI SU SANZIONI AMMINISTRATIVE PECUNIARIE DI CUI A DECRETI LEGISLATIVI N. 145 E 146 DEL 2 AGOSTO 2007, DI COMPETENZA DELL`AUTORITA` GARANTE DELLA CONCORRENZA E DEL MERCATO - ART. 9, C. 1, DEL D.L. 30/12/2008, N. 207')"
        ' Descriptions are not normalised. The same subject appears as 'FONDO PERDUTO' at 8077 and
        ' 8078 but as 'FONDO PERD' at 8079, so grouping rows by description text would split this
        ' set.
        sql &= vbCrLf & ", ('8077','Erario','AAAA',0,0,'3 Non compilare', 0, 'CONTRIBUTO A FONDO PERDUTO-RESTITUZIONE SOMME NON SPETTANTI-CAPITALE-ART.25 DL19/5/20,N34')"
        sql &= vbCrLf & ", ('8078','Erario','AAAA',0,0,'3 Non compilare', 0, 'CONTRIBUTO A FONDO PERDUTO-RESTITUZIONE SOMME NON SPETTANTI-INTERESSI-ART.25-DL19/5/20,N.34')"
        sql &= vbCrLf & ", ('8079','Erario','AAAA',0,0,'3 Non compilare', 0, 'CONTRIBUTO A FONDO PERD-RESTIT.SOMME NON SPETTANTI-SANZIONE-ART.25-DL19/5/20,N.34')"
        sql &= vbCrLf & ", ('8080','Erario','AAAA',0,0,'1 Obbligatorio', 0, 'VERSAMENTO DELLE IMPOSTE, SANZIONI ED INTERESSI AI FINI DELLA REGOLARIZZAZIONEDELLE ATTIVITA` DEPOSITATE E DELLE SOMME DETENUTE ALL` ESTERO - ARTICOLO 5-SEPTIES DEL DECRETO LEGGE N. 148/2017')"
        ' 8082 is the only code beginning with a digit that has flags 1,0. The other digit-led
        ' codes with office flag 1 are 7497 to 7502, and all of them have 1,1.
        sql &= vbCrLf & ", ('8082','Erario','AAAA',1,0,'1 Obbligatorio', 0, 'LITI FISCALI PENDENTI - DEFINIZIONE AI SENSI DELL`ARTICOLO 39, COMMA 12, DEL DECRETO LEGGE 6 LUGLIO 2011, N. 98')"
        sql &= vbCrLf & ", ('8084','Erario','AAAA',0,0,'1 Obbligatorio', 0, 'RESTITUZIONE DI SOMME EROGATE DALL`AGENZIA DELLE ENTRATE INDEBITAMENTE PERCEPITE - IMPOSTA')"
        sql &= vbCrLf & ", ('8085','Erario','AAAA',0,0,'1 Obbligatorio', 0, 'RESTITUZIONE DI SOMME EROGATE DALL`AGENZIA DELLE ENTRATE INDEBITAMENTE  PERCEPITE -  INTERESSI')"
        sql &= vbCrLf & ", ('8086','Erario','AAAA',0,0,'1 Obbligatorio', 0, 'RESTITUZIONE DI SOMME EROGATE DALL`AGENZIA DELLE ENTRATE INDEBITAMENTE  PERCEPITE -  SANZIONI')"
        sql &= vbCrLf & ", ('8109','Erario','AAAA',0,0,'1 Obbligatorio', 0, 'DEFINIZIONE DELLE LITI FISCALI PENDENTI AI SENSI DELL`ARTICOLO 3, COMMA 2-BIS, DEL  DECRETO LEGGE 25 MARZO 2010, N. 40- RISOLUZIONE N. 53/E DEL 21.06.2010')"
        sql &= vbCrLf & ", ('8114','Erario','AAAA',0,0,'3 Non compilare', 0, 'SANZIONE DI CUI ALL` ART. 11, C. 1 DLGS. N.  471/97  AI SENSI DELL`ART. 2, C. 1 DL . N. 16 DEL 2/3/2012 - RIMESSIONE IN BONIS')"
        sql &= vbCrLf & ", ('8115','Erario','AAAA',0,0,'3 Non compilare', 0, 'SANZIONE  DI CUI ALL`ART. 11, C. 1, DEL DLGS N. 471/97 DOVUTA AI SENSI DELL`ART. 2, C. 2 DEL DL N. 16/2012- RIMESSIONE IN BONIS 5 PER MILLE')"
        ' 8128 to 8133 hold two sets of capital, interest and penalty. Case in the descriptions is
        ' mixed, for example 'DL n. 73' at 8129 against 'DL N. 41' at 8128, so a case-sensitive
        ' search can miss rows.
        sql &= vbCrLf & ", ('8128','Erario','AAAA',0,0,'3 Non compilare', 0, 'CONTRIBUTO A FONDO PERDUTO DECRETO SOSTEGNI  RESTITUZIONE SPONTANEA - CAPITALE  ART. 1 DL N. 41 DEL 2021')"
        sql &= vbCrLf & ", ('8129','Erario','AAAA',0,0,'3 Non compilare', 0, 'CONTRIBUTO A FONDO PERDUTO DECRETO SOSTEGNI  RESTITUZIONE SPONTANEA - INTERESSI  ART. 1 c. 5, DL n. 73 del 2021')"
        sql &= vbCrLf & ", ('8130','Erario','AAAA',0,0,'3 Non compilare', 0, 'CONTRIBUTO A FONDO PERDUTO DECRETO SOSTEGNI  RESTITUZIONE SPONTANEA - SANZIONE  ART. 1 DL N. 41 DEL 2021')"
        sql &= vbCrLf & ", ('8131','Erario','AAAA',0,0,'3 Non compilare', 0, 'CONTRIBUTO A FONDO PERDUTO DECRETO SOSTEGNI-BIS STAGIONALE -  RESTITUZIONE SPONTANEA - CAPITALE - ART. 1, C. 5., DL N. 73 DEL 2021')"
        sql &= vbCrLf & ", ('8132','Erario','AAAA',0,0,'3 Non compilare', 0, 'CONTRIBUTO A FONDO PERDUTO DECRETO SOSTEGNI-BIS STAGIONALE - RESTITUZIONE SPONTANEA - INTERESSI - ART. 1, C. 5., DL N. 73 DEL 2021')"
        sql &= vbCrLf & ", ('8133','Erario','AAAA',0,0,'3 Non compilare', 0, 'CONTRIBUTO A FONDO PERDUTO DECRETO SOSTEGNI-BIS STAGIONALE - RESTITUZIONE SPONTANEA - SANZIONE - ART. 1, C. 5., DL n. 73 DEL 2021')"
        sql &= vbCrLf & ", ('8200','Erario','AAAA',0,0,'3 Non compilare', 0, 'DEFINIZIONE INCENTIVI CONTO ENERGIA  ARTICOLO 36, COMMA 2, DEL DECRETO-LEGGE 26/10/2019, N. 124')"
        ' 8936 pairs by description with 3370 and 1931 (the unità da diporto tax and its
        ' interest). All three use flags 0,0 and '1 Obbligatorio', even though the codes sit far
        ' apart.
        sql &= vbCrLf & ", ('8935','Erario','AAAA',0,0,'1 Obbligatorio', 0, 'SANZIONE DI CUI ALL`ARTICOLO 13 DEL D.LGS. 472/1997 - RAVVEDIMENTO - ART. 16, COMMA 15-BIS, D.L. 201/2011 ')"
        sql &= vbCrLf & ", ('8936','Erario','AAAA',0,0,'1 Obbligatorio', 0, 'TASSA SULLE UNITÀ DA DIPORTO - ART. 16, COMMA 2, D.L. 201/2011 - SANZIONE')"
        sql &= vbCrLf & ", ('8937','Erario','AAAA',0,0,'1 Obbligatorio', 0, 'SANZIONE DI CUI ALL`ARTICOLO 13 DEL D.LGS. 472/1997 - RAVVEDIMENTO - ART. 16, COMMA 15-BIS, D.L. 201/2011 - AEROTAXI')"
        ' 941S comes after 8937 because '9' > '8' at the first character. Compared as numbers, 941
        ' would sort well before 8937, so a numeric sort would move the whole S/T pair up the
        ' list.
        sql &= vbCrLf & ", ('941S','Erario','AAAA',0,0,'3 Non compilare', 0, 'RIVERSAMENTO DA PARTE DEGLI INTERMEDIARI CONVENZIONATI DELLE SOMME RISCOSSE NEL TERRITORIO DELLA REGIONE SICILIANA  A TITOLO DI CONTRIBUTO UNIFICATO PER LE SPESE DI GIUSTIZIA E DEI RELATIVI INTERESSI')"
        sql &= vbCrLf & ", ('941T','Erario','AAAA',0,0,'3 Non compilare', 0, 'RIVERSAMENTO DA PARTE DEGLI INTERMEDIARI CONVENZIONATI DELLE SOMME RISCOSSE NEL RESTANTE TERRITORIO NAZIONALE  A TITOLO DI CONTRIBUTO UNIFICATO PER LE SPESE DI GIUSTIZIA E DEI RELATIVI INTERESSI')"
        ' Codes are not only numeric. Letters and mixed forms such as 'A100', '171S', 'GA0S' and
        ' 'CPEO' also occur. Tributo is therefore inserted as a quoted string, and the list is
        ' ordered as text, digits first.
        sql &= vbCrLf & ", ('A100','Erario','AAAA',1,1,'3 Non compilare', 0, 'SPESE DI NOTIFICA PER ATTI IMPOSITIVI')"
        ' A130, A131 and A132 list the tax, then the penalty, then the interest, which differs
        ' from the tax, interest, penalty order at 7497. A row's position inside a set does not
        ' identify the kind of amount; only the description does.
        sql &= vbCrLf & ", ('A130','Erario','AAAA',1,1,'3 Non compilare', 0, 'IMPOSTA SOSTITUTIVA DELLE IMPOSTE IPOTECARIA E CATASTALE PER I CONTRATTI DI LEASING IMMOBILIARE DI CUI ALL’ART. 1, C. 16, L. N. 220/2010 – AVVISO DI LIQUIDAZIONE')"
        sql &= vbCrLf & ", ('A131','Erario','AAAA',1,1,'3 Non compilare', 0, 'SANZIONE AMMINISTRATIVA SU IMPOSTA SOSTITUTIVA DELLE IMPOSTE IPOTECARIA E CATASTALE PER I CONTRATTI DI LEASING IMMOBILIARE DI CUI ALL’ART.1, C. 16, L. N. 220/2010 – AVVISO DI LIQUIDAZIONE')"
        sql &= vbCrLf & ", ('A132','Erario','AAAA',1,1,'3 Non compilare', 0, 'INTERESSI SU IMPOSTA SOSTITUTIVA DELLE IMPOSTE IPOTECARIA E CATASTALE PER I CONTRATTI DI LEASING IMMOBILIARE DI CUI ALL’ART. 1, C. 16, L. N. 220/2010 – AVVISO DI LIQUIDAZIONE')"
        ' A135 to A138 share the tail '- Avviso di Liquidazione dell’Imposta-Irrogazione delle
        ' Sanzioni'. They differ only in the words before it: Imposta di Registro, Imposta di
        ' Bollo, Sanzioni, Interessi.
        sql &= vbCrLf & ", ('A135','Erario','AAAA',1,1,'3 Non compilare', 0, 'LOCAZIONE E AFFITTO DI BENI IMMOBILI – Imposta di Registro - Avviso di Liquidazione dell’Imposta-Irrogazione delle Sanzioni')"
        sql &= vbCrLf & ", ('A136','Erario','AAAA',1,1,'3 Non compilare', 0, 'LOCAZIONE E AFFITTO DI BENI IMMOBILI – Imposta di Bollo - Avviso di Liquidazione dell’Imposta-Irrogazione delle Sanzioni')"
        sql &= vbCrLf & ", ('A137','Erario','AAAA',1,1,'3 Non compilare', 0, 'LOCAZIONE E AFFITTO DI BENI IMMOBILI – Sanzioni - Avviso di Liquidazione dell’Imposta-Irrogazione delle Sanzioni')"
        sql &= vbCrLf & ", ('A138','Erario','AAAA',1,1,'3 Non compilare', 0, 'LOCAZIONE E AFFITTO DI BENI IMMOBILI – Interessi - Avviso di Liquidazione dell’Imposta-Irrogazione delle Sanzioni')"
        ' A201 to A204 share flags 1,0, but A201 uses '1 Obbligatorio' while A202 to A204 use '2
        ' Facoltativo'. The identifier rule can differ even inside a group whose flags agree.
        sql &= vbCrLf & ", ('A201','Erario','AAAA',1,0,'1 Obbligatorio', 0, 'DECRETO TAVOLARE - IMPOSTA IPOTECARIA')"
        sql &= vbCrLf & ", ('A202','Erario','AAAA',1,0,'2 Facoltativo', 0, 'DECRETO TAVOLARE - SANZIONE')"
        sql &= vbCrLf & ", ('A203','Erario','AAAA',1,0,'2 Facoltativo', 0, 'DECRETO TAVOLARE - INTERESSI')"
        ' A204 and A100 both describe notification costs, yet A100 has flags 1,1 with '3 Non
        ' compilare' and A204 has 1,0 with '2 Facoltativo'. Similar wording does not mean matching
        ' settings.
        sql &= vbCrLf & ", ('A204','Erario','AAAA',1,0,'2 Facoltativo', 0, 'DECRETO TAVOLARE - SPESE DI NOTIFICA')"
        sql &= vbCrLf & ", ('A500','Erario','AAAA',1,1,'3 Non compilare', 0, 'ADDIZIONALE ERARIALE ALLA TASSA AUTOMOBILISTICA - ART. 23, C. 21, D.L. 98/2011 - ATTO DI ACCERTAMENTO')"
        sql &= vbCrLf & ", ('A501','Erario','AAAA',1,1,'3 Non compilare', 0, 'ADDIZIONALE ERARIALE ALLA TASSA AUTOMOBILISTICA - ART. 23, C. 21, D.L. 98/2011 - SANZIONE- ATTO DI ACCERTAMENTO')"
        sql &= vbCrLf & ", ('A502','Erario','AAAA',1,1,'3 Non compilare', 0, 'ADDIZIONALE ERARIALE ALLA TASSA AUTOMOBILISTICA - ART. 23, C. 21, D.L. 98/2011 - INTERESSI -ATTO DI ACCERTAMENTO')"
        ' The BD codes end in a two-digit area number that recurs in the CC, CG and MB groups: 03
        ' BOLZANO, 07 FVG, 15 SARDEGNA, 16 SICILIA, 18 TRENTO, 20 VALLE D`AOSTA. For the row
        ' without an area, BD uses 01 where the other groups use 00.
        sql &= vbCrLf & ", ('BD01','Erario','AAAA',0,0,'3 Non compilare', 0, 'BOLLO DIGITALE')"
        sql &= vbCrLf & ", ('BD03','Erario','AAAA',0,0,'3 Non compilare', 0, 'BOLLO DIGITALE – BOLZANO (provincia)')"
        sql &= vbCrLf & ", ('BD07','Erario','AAAA',0,0,'3 Non compilare', 0, 'BOLLO DIGITALE – FVG (Regione Friuli)')"
        sql &= vbCrLf & ", ('BD15','Erario','AAAA',0,0,'3 Non compilare', 0, 'BOLLO DIGITALE – SARDEGNA')"
        sql &= vbCrLf & ", ('BD16','Erario','AAAA',0,0,'3 Non compilare', 0, 'BOLLO DIGITALE – SICILIA')"
        sql &= vbCrLf & ", ('BD18','Erario','AAAA',0,0,'3 Non compilare', 0, 'BOLLO DIGITALE – TRENTO (Provincia)')"
        ' BD20 writes VALLE D`AOSTA with a backtick, and so do CC20, CG20 and MB20. A search that
        ' uses a plain apostrophe finds none of these four rows.
        sql &= vbCrLf & ", ('BD20','Erario','AAAA',0,0,'3 Non compilare', 0, 'BOLLO DIGITALE - VALLE D`AOSTA')"
        sql &= vbCrLf & ", ('C300','Erario','AAAA',0,0,'1 Obbligatorio', 0, 'BREVETTI E DISEGNI – DEPOSITO, ANNUALITÀ. DIRITTI DI OPPOSIZIONE. ALTRI TRIBUTI')"
        sql &= vbCrLf & ", ('C301','Erario','AAAA',0,0,'1 Obbligatorio', 0, 'ANNUALITÀ CONVALIDA BREVETTO EUROPEO')"
        sql &= vbCrLf & ", ('C302','Erario','AAAA',0,0,'1 Obbligatorio', 0, 'MARCHIO – PRIMO DEPOSITO, RINNOVO')"
        ' CBSC and CBSE share every setting and differ only in the final letter and in the closing
        ' 'QUOTA CONSOB' or 'QUOTA STATO'.
        sql &= vbCrLf & ", ('CBSC','Erario','AAAA',0,0,'1 Obbligatorio', 0, 'SANZ. AMM.VE PECUNIARIE DI COMPETENZA CONSOB - D. LGS. 58/1998 - QUOTA CONSOB')"
        sql &= vbCrLf & ", ('CBSE','Erario','AAAA',0,0,'1 Obbligatorio', 0, 'SANZ. AMM.VE PECUNIARIE DI COMPETENZA CONSOB - D. LGS. 58/1998 - QUOTA STATO')"
        ' The CC, CG and MB groups each carry the same seven suffixes, 00, 03, 07, 15, 16, 18 and
        ' 20, all with flags 0,0 and '3 Non compilare'. An area added to one group is not added to
        ' the others unless those rows are written too.
        sql &= vbCrLf & ", ('CC00','Erario','AAAA',0,0,'3 Non compilare', 0, 'RIVERSAMENTI INTERMEDIARI - MARCA CAMBIALI / CONTRATTI DI BORSA')"
        sql &= vbCrLf & ", ('CC03','Erario','AAAA',0,0,'3 Non compilare', 0, 'RIVERSAMENTI INTERMEDIARI - MARCA CAMBIALI / CONTRATTI DI BORSA - BOLZANO')"
        sql &= vbCrLf & ", ('CC07','Erario','AAAA',0,0,'3 Non compilare', 0, 'RIVERSAMENTI INTERMEDIARI - MARCA CAMBIALI/CONTRATTI DI BORSA - FVG')"
        sql &= vbCrLf & ", ('CC15','Erario','AAAA',0,0,'3 Non compilare', 0, 'RIVERSAMENTI INTERMEDIARI - MARCA CAMBIALI / CONTRATTI DI BORSA - SARDEGNA')"
        sql &= vbCrLf & ", ('CC16','Erario','AAAA',0,0,'3 Non compilare', 0, 'RIVERSAMENTI INTERMEDIARI - MARCA CAMBIALI / CONTRATTI DI BORSA - SICILIA')"
        sql &= vbCrLf & ", ('CC18','Erario','AAAA',0,0,'3 Non compilare', 0, 'RIVERSAMENTI INTERMEDIARI - MARCA CAMBIALI / CONTRATTI DI BORSA - TRENTO')"
        sql &= vbCrLf & ", ('CC20','Erario','AAAA',0,0,'3 Non compilare', 0, 'RIVERSAMENTI INTERMEDIARI - MARCA CAMBIALI / CONTRATTI DI BORSA - VALLE D`AOSTA')"
        ' The remaining bodies appear in blocks, but the insert does not depend on row order. The
        ' ascending code order is only there for reading and for finding a code to edit.
        sql &= vbCrLf & ", ('CFAS','INPS','AAAA',0,0,'1 Obbligatorio', 0, 'CONTR.FORFETTARIO 156 EURO - EMERS.LAV.IRREGOLARE -SETT.ASS.PERS-DM.7/7/2020')"
        ' CFAS, CFLD and CFZP sit between CC20 and CG00 because 'F' < 'G' at the second character.
        ' As a result the body switches from Erario to INPS and back within a few rows.
        sql &= vbCrLf & ", ('CFLD','INPS','AAAA',0,0,'1 Obbligatorio', 0, 'CONTR.FORFETTARIO 156 EURO-EMERS.LAV.IRREGOLARE-SET.LAV.DOM.E SOS.FAM-DM.7/7/2020')"
        sql &= vbCrLf & ", ('CFZP','INPS','AAAA',0,0,'1 Obbligatorio', 0, 'CONTR.FORFETTARIO 300E URO - EMERS.LAV.IRREGOLARE SET.AGR-ALL-ZOOT-PES-DM7/7/2020')"
        sql &= vbCrLf & ", ('CG00','Erario','AAAA',0,0,'3 Non compilare', 0, 'RIVERSAMENTI INTERMEDIARI - TASSE CONCESSIONI GOVERNATIVE')"
        sql &= vbCrLf & ", ('CG03','Erario','AAAA',0,0,'3 Non compilare', 0, 'RIVERSAMENTI INTERMEDIARI - TASSE CONCESSIONI GOVERNATIVE - BOLZANO')"
        sql &= vbCrLf & ", ('CG07','Erario','AAAA',0,0,'3 Non compilare', 0, 'RIVERSAMENTI INTERMEDIARI - TASSE CONCESSIONI GOVERNATIVE - FVG')"
        sql &= vbCrLf & ", ('CG15','Erario','AAAA',0,0,'3 Non compilare', 0, 'RIVERSAMENTI INTERMEDIARI - TASSE CONCESSIONI GOVERNATIVE - SARDEGNA')"
        sql &= vbCrLf & ", ('CG16','Erario','AAAA',0,0,'3 Non compilare', 0, 'RIVERSAMENTI INTERMEDIARI - TASSE CONCESSIONI GOVERNATIVE - SICILIA')"
        sql &= vbCrLf & ", ('CG18','Erario','AAAA',0,0,'3 Non compilare', 0, 'RIVERSAMENTI INTERMEDIARI - TASSE CONCESSIONI GOVERNATIVE - TRENTO')"
        sql &= vbCrLf & ", ('CG20','Erario','AAAA',0,0,'3 Non compilare', 0, 'RIVERSAMENTI INTERMEDIARI - TASSE CONCESSIONI GOVERNATIVE - VALLE D`AOSTA')"
        ' CLOC and LIFA both cite ART. 54-BIS of D.L. 50/2017 and both use '3 Non compilare'. LIFA
        ' has office flag 1 while CLOC has 0.
        sql &= vbCrLf & ", ('CLOC','Erario','AAAA',0,0,'3 Non compilare', 0, 'FINANZIAMENTO DEL CONTRATTO DI LAVORO OCCASIONALE  ART. 54-BIS D.L. N. 50/2017.')"
        ' CPEO is placed before CPE1 here, although in a text comparison '1' sorts before 'O'. The
        ' insert is unaffected, since row order does not matter to it.
        sql &= vbCrLf & ", ('CPEO','INPS','AAAA',0,0,'1 Obbligatorio', 0, 'CONTRIBUTI A FAVORE DEI LAVORATORI DIPENDENTI ISCRITTI AL FPLD - GESTIONE ORDINARIA - IN ASPETTATIVA PER CARICHE PUBBLICHE ELETTIVE - ART. 38 DELLA LEGGE  N. 488/1999')"
        sql &= vbCrLf & ", ('CPE1','INPS','AAAA',0,0,'1 Obbligatorio', 0, 'CONTRIBUTI A FAVORE DEI LAVORATORI DIPENDENTI ISCRITTI AL FONDO PENSIONI LAVORATORI DIPENDENTI (FPLD) - GESTIONE ASSICURATIVA PER IL PERSONALE ENEL E DELLE AZIENDE ELETTRICHE PRIVATE - IN ASPETTATIVA PER CARICHE PUBBLICHE ELETTIVE - ART. 38 DELLA LEGGE N. 488/1999')"
        sql &= vbCrLf & ", ('CPE2','INPS','AAAA',0,0,'1 Obbligatorio', 0, 'CONTRIBUTI A FAVORE DEI LAVORATORI DIPENDENTI ISCRITTI AL FONDO PENSIONI LAVORATORI DIPENDENTI (FPLD) - GESTIONE ASSICURATIVA PER IL PERSONALE ADDETTO AI PUBBLICI SERVIZI DI TRASPORTO - IN ASPETTATIVA PER CARICHE PUBBLICHE ELETTIVE - ART. 38 DELLA LEGGE N. 488/1999')"
        sql &= vbCrLf & ", ('CPE3','INPS','AAAA',0,0,'1 Obbligatorio', 0, 'CONTRIBUTI A FAVORE DEI LAVORATORI DIPENDENTI ISCRITTI AL FONDO PENSIONI LAVORATORI DIPENDENTI (FPLD) - GESTIONE ASSICURATIVA PER IL PERSONALE ADDETTO AI PUBBLICI SERVIZI DI TELEFONIA - IN ASPETTATIVA PER CARICHE PUBBLICHE ELETTIVE – ART. 38 DELLA LEGGE N. 488/1999')"
        sql &= vbCrLf & ", ('CPE4','INPS','AAAA',0,0,'1 Obbligatorio', 0, 'CONTRIBUTI A FAVORE DEI LAVORATORI DIPENDENTI ISCRITTI AL FONDO DI PREVIDENZA PER IL PERSONALE DI VOLO DIPENDENTE DELLE AZIENDE DI NAVIGAZIONE AEREA, IN ASPETTATIVA PER CARICHE PUBBLICHE ELETTIVE - ART. 38 DELLA LEGGE N. 488/1999')"
        sql &= vbCrLf & ", ('CPE5','INPS','AAAA',0,0,'1 Obbligatorio', 0, 'CONTRIBUTI A FAVORE DEI LAVORATORI DIPENDENTI ISCRITTI AL FONDO DI PREVIDENZA PER GLI IMPIEGATI DIPENDENTI DAI CONCESSIONARI DEL SERVIZIO DI RISCOSSIONE TRIBUTI E DELLE ALTRE ENTRATE DELLO STATO E DEGLI ENTI PUBBLICI, IN ASPETTATIVA PER CARICHE PUBBLICHE ELETTIVE - ART. 38 DELLA LEGGE N. 488/1999')"
        sql &= vbCrLf & ", ('CPE6','INPS','AAAA',0,0,'1 Obbligatorio', 0, 'CONTRIBUTI A FAVORE DEI LAVORATORI DIPENDENTI ISCRITTI ALL’EX GESTIONE IPOST, IN ASPETTATIVA PER CARICHE PUBBLICHE ELETTIVE - ART. 38 DELLA LEGGE N. 488/1999')"
        sql &= vbCrLf & ", ('CPE7','INPS','AAAA',0,0,'1 Obbligatorio', 0, 'CONTRIBUTI A FAVORE DEI LAVORATORI DIPENDENTI ISCRITTI ALL’EX GESTIONE ENPALS, IN ASPETTATIVA PER CARICHE PUBBLICHE ELETTIVE - ART. 38 DELLA LEGGE N. 488/1999')"
        sql &= vbCrLf & ", ('CPE8','INPS','AAAA',0,0,'1 Obbligatorio', 0, 'CONTRIBUTI A FAVORE DEI LAVORATORI DIPENDENTI ISCRITTI AL FONDO FERROVIE DELLO STATO, IN ASPETTATIVA PER CARICHE PUBBLICHE ELETTIVE - ART. 38 DELLA LEGGE N. 488/1999')"
        ' GA01 to GA0Z all have flags 1,0 and '1 Obbligatorio'. After GA05 the fourth character
        ' moves from digits to letters (S, T, Z), following text order.
        sql &= vbCrLf & ", ('GA01','Erario','AAAA',1,0,'1 Obbligatorio', 0, 'CONTRIBUTO UNIFICATO PER I RICORSI PROMOSSI DINANZI AL GIUDICE AMMINISTRATIVO')"
        sql &= vbCrLf & ", ('GA02','Erario','AAAA',1,0,'1 Obbligatorio', 0, 'CONTRIBUTO UNIFICATO PER I RICORSI INCIDENTALI DINANZI AL GIUDICE AMMINISTRATIVO')"
        sql &= vbCrLf & ", ('GA03','Erario','AAAA',1,0,'1 Obbligatorio', 0, 'CONTRIBUTO UNIFICATO PER I MOTIVI AGGIUNTI A RICORSI PROMOSSI  DINANZI AL GIUDICE AMMINISTRATIVO')"
        sql &= vbCrLf & ", ('GA04','Erario','AAAA',1,0,'1 Obbligatorio', 0, 'CONTRIBUTO UNIFICATO PER I RICORSI STRAORDINARI AL PRESIDENTE DELLA REPUBBLICA')"
        sql &= vbCrLf & ", ('GA05','Erario','AAAA',1,0,'1 Obbligatorio', 0, 'CONTRIBUTO UNIFICATO PER I RICORSI STRAORDINARI AL PRESIDENTE DELLA REGIONE SICILIANA')"
        sql &= vbCrLf & ", ('GA0S','Erario','AAAA',1,0,'1 Obbligatorio', 0, 'CONTRIBUTO UNIFICATO GIUSTIZIA AMMINISTRATIVA – SANZIONE - ARTICOLO 16, COMMA 1-BIS, DEL D.P.R. N. 115/2002')"
        sql &= vbCrLf & ", ('GA0T','Erario','AAAA',1,0,'1 Obbligatorio', 0, 'CONTRIBUTO UNIFICATO A SEGUITO DI INVITO AL PAGAMENTO DA PARTE DELLA GIUSTIZIA AMMINISTRATIVA – ARTICOLO 248 DEL D.P.R. N. 115/2002')"
        sql &= vbCrLf & ", ('GA0Z','Erario','AAAA',1,0,'1 Obbligatorio', 0, 'CONTRIBUTO UNIFICATO GIUSTIZIA AMMINISTRATIVA – INTERESSI - ARTICOLO 16, COMMA 1, DEL D.P.R. N. 115/2002')"
        sql &= vbCrLf & ", ('LIFA','Erario','AAAA',1,0,'3 Non compilare', 0, 'FINANZIAMENTO DEL  LIBRETTO DI FAMIGLIA PER L`ACCESSO A  PRESTAZIONI DI LAVORO OCCASIONALE ART.54-BIS-DL.50/2017')"
        ' The three MA rows are the only ones with office flag 1 and rule '6 ID Concessione
        ' Demaniale'.
        sql &= vbCrLf & ", ('MA11','Demanio Marittimo','AAAA',1,0,'6 ID Concessione Demaniale', 0, 'CANONI DERIVANTI DALL’USO DI BENI DEMANIALI MARITTIMI -DECRETO LEGGE 5 OTTOBRE 1993, N. 400, E SUCCESSIVE MODIFICAZIONI')"
        sql &= vbCrLf & ", ('MA12','Demanio Marittimo','AAAA',1,0,'6 ID Concessione Demaniale', 0, 'INDENNIZZI DOVUTI IN CASO DI OCCUPAZIONE ABUSIVA DI BENI DEL DEMANIO MARITTIMO E REALIZZAZIONE SUI BENI DEMANIALI MARITTIMI DI OPERE INAMOVIBILI IN DIFETTO ASSOLUTO DI TITOLO ABILITATIVO O IN PRESENZA DI TITOLO ABILITATIVO CHE PER IL SUO CONTENUTO È INCOMPATIBILE CON LA DESTINAZIONE E DISCIPLINA DEL BENE DEMANIALE AI SENSI DELLA NORMATIVA VIGENTE')"
        sql &= vbCrLf & ", ('MA13','Demanio Marittimo','AAAA',1,0,'6 ID Concessione Demaniale', 0, 'QUOTA DI CANONI DEMANIALI MARITTIMI DI SPETTANZA REGIONALE - ARTICOLO 3, COMMA 1, DEL DECRETO LEGGE 5 OTTOBRE 1993, N. 400, E SUCCESSIVE MODIFICAZIONI')"
        sql &= vbCrLf & ", ('MB00','Erario','AAAA',0,0,'3 Non compilare', 0, 'RIVERSAMENTI INTERMEDIARI - IMPOSTA DI BOLLO')"
        sql &= vbCrLf & ", ('MB03','Erario','AAAA',0,0,'3 Non compilare', 0, 'RIVERSAMENTI INTERMEDIARI - IMPOSTA DI BOLLO - BOLZANO')"
        sql &= vbCrLf & ", ('MB07','Erario','AAAA',0,0,'3 Non compilare', 0, 'RIVERSAMENTI INTERMEDIARI - IMPOSTA DI BOLLO - FVG')"
        sql &= vbCrLf & ", ('MB15','Erario','AAAA',0,0,'3 Non compilare', 0, 'RIVERSAMENTI INTERMEDIARI - IMPOSTA DI BOLLO - SARDEGNA')"
        sql &= vbCrLf & ", ('MB16','Erario','AAAA',0,0,'3 Non compilare', 0, 'RIVERSAMENTI INTERMEDIARI - IMPOSTA DI BOLLO - SICILIA')"
        sql &= vbCrLf & ", ('MB18','Erario','AAAA',0,0,'3 Non compilare', 0, 'RIVERSAMENTI INTERMEDIARI - IMPOSTA DI BOLLO - TRENTO')"
        sql &= vbCrLf & ", ('MB20','Erario','AAAA',0,0,'3 Non compilare', 0, 'RIVERSAMENTI INTERMEDIARI - IMPOSTA DI BOLLO - VALLE D`AOSTA')"
        sql &= vbCrLf & ", ('MSER','Erario','AAAA',0,0,'3 Non compilare', 0, 'MARCA SERVIZI')"
        sql &= vbCrLf & ", ('NRPP','Erario','AAAA',0,0,'3 Non compilare', 0, 'IMPOSTA SOSTITUTIVA DELL` IRPEF - NUOVI RESIDENTI-ART.24-BIS, COMMA 2, DEL T.U.I.R.')"
        ' In the INPDAP codes, the digit after P picks the cassa and the last two digits the kind
        ' of contribution. 36 is CONTRIBUZIONE AGGIUNTIVA SINDACALE and 38 is CONTRIBUZIONE
        ' FIGURATIVA PER CARICHE ELETTIVE; for example, P536 is CASSA C.P.S. with 36. The digits 6
        ' and 7 do not occur after P.
        sql &= vbCrLf & ", ('P136','INPDAP','AAAA',0,0,'1 Obbligatorio', 0, 'CASSA C.T.P.S. - CONTRIBUZIONE AGGIUNTIVA SINDACALE')"
        sql &= vbCrLf & ", ('P138','INPDAP','AAAA',0,0,'1 Obbligatorio', 0, 'CASSA C.T.P.S. - CONTRIBUZIONE FIGURATIVA PER CARICHE ELETTIVE')"
        sql &= vbCrLf & ", ('P236','INPDAP','AAAA',0,0,'1 Obbligatorio', 0, 'CASSA C.P.D.E.L. - CONTRIBUZIONE AGGIUNTIVA SINDACALE')"
        sql &= vbCrLf & ", ('P238','INPDAP','AAAA',0,0,'1 Obbligatorio', 0, 'CASSA C.P.D.E.L. - CONTRIBUZIONE FIGURATIVA PER CARICHE ELETTIVE')"
        sql &= vbCrLf & ", ('P336','INPDAP','AAAA',0,0,'1 Obbligatorio', 0, 'CASSA C.P.I. - CONTRIBUZIONE AGGIUNTIVA SINDACALE')"
        sql &= vbCrLf & ", ('P338','INPDAP','AAAA',0,0,'1 Obbligatorio', 0, 'CASSA C.P.I. - CONTRIBUZIONE FIGURATIVA PER CARICHE ELETTIVE')"
        sql &= vbCrLf & ", ('P436','INPDAP','AAAA',0,0,'1 Obbligatorio', 0, 'CASSA C.P.U.G. - CONTRIBUZIONE AGGIUNTIVA SINDACALE')"
        sql &= vbCrLf & ", ('P438','INPDAP','AAAA',0,0,'1 Obbligatorio', 0, 'CASSA C.P.U.G. - CONTRIBUZIONE FIGURATIVA PER CARICHE ELETTIVE')"
        sql &= vbCrLf & ", ('P536','INPDAP','AAAA',0,0,'1 Obbligatorio', 0, 'CASSA C.P.S. - CONTRIBUZIONE AGGIUNTIVA SINDACALE')"
        sql &= vbCrLf & ", ('P538','INPDAP','AAAA',0,0,'1 Obbligatorio', 0, 'CASSA C.P.S. - CONTRIBUZIONE FIGURATIVA PER CARICHE ELETTIVE')"
        sql &= vbCrLf & ", ('P836','INPDAP','AAAA',0,0,'1 Obbligatorio', 0, 'ENPDEP - CONTRIBUZIONE AGGIUNTIVA SINDACALE')"
        sql &= vbCrLf & ", ('P838','INPDAP','AAAA',0,0,'1 Obbligatorio', 0, 'ENPDEP - CONTRIBUZIONE FIGURATIVA PER CARICHE ELETTIVE')"
        sql &= vbCrLf & ", ('P936','INPDAP','AAAA',0,0,'1 Obbligatorio', 0, 'CASSA UNICA DEL CREDITO - CONTRIBUZIONE AGGIUNTIVA SINDACALE')"
        sql &= vbCrLf & ", ('P938','INPDAP','AAAA',0,0,'1 Obbligatorio', 0, 'CASSA UNICA DEL CREDITO - CONTRIBUZIONE FIGURATIVA PER CARICHE ELETTIVE')"
        ' RECT and REDT both cite ART. 103 of D.L. 34/2020 but differ in rule, '3 Non compilare'
        ' against '1 Obbligatorio'. Both are booked to Erario.
        sql &= vbCrLf & ", ('RECT','Erario','AAAA',0,0,'3 Non compilare', 0, 'CITTADINI STRANIERI  CONTRIBUTO FORFETTARIO 130 EURO - ART. 103, COMMA 2, D.L. N. 34/2020')"
        sql &= vbCrLf & ", ('REDT','Erario','AAAA',0,0,'1 Obbligatorio', 0, 'DATORI DI LAVORO - CONTRIBUTO FORFETTARIO 500 EURO - ART. 103, COMMA 1, D.L. N. 34/2020')"
        ' SAMM is the last INPS row. The INPS codes fall into three separate runs in this list:
        ' CFAS to CFZP, CPEO to CPE8, and SAMM.
        sql &= vbCrLf & ", ('SAMM','INPS','AAAA',0,0,'1 Obbligatorio', 0, 'SANZ. AMM.ART.2 C1 BIS,DL 12-9-83 N 463, CONV.MODIF L.11-11-983,N.638')"
        ' T89T to T99T follow the pattern T, two digits, T, and all carry flags 1,0. The rule
        ' changes inside the run: T92T and T93T use '1 Obbligatorio', the rest '3 Non compilare'.
        sql &= vbCrLf & ", ('T89T','Erario','AAAA',1,0,'3 Non compilare', 0, 'RIMBORSI SPESE DOVUTI PER OPERAZIONI EFFETTUATE PRESSO GLI SPORTELLI DEGLI UFFICI PROVINCIALI - TERRITORIO')"
        sql &= vbCrLf & ", ('T90T','Erario','AAAA',1,0,'3 Non compilare', 0, 'RIMBORSI SPESE PER RILASCIO MAPPE E PLANIMETRIE SU SUPPORTO INFORMATICO')"
        sql &= vbCrLf & ", ('T91T','Erario','AAAA',1,0,'3 Non compilare', 0, 'IMPOSTA DI BOLLO DOVUTA IN RELAZIONE ALLE OPERAZIONI EFFETTUATE PRESSO GLI SPORTELLI DEGLI UFFICI PROVINCIALI - TERRITORIO')"
        sql &= vbCrLf & ", ('T92T','Erario','AAAA',1,0,'1 Obbligatorio', 0, 'IMPOSTA IPOTECARIA DOVUTA PER LA PRESENTAZIONE DELLE FORMALITÎ IPOTECARIE PRESSO I REPARTI DI PUBBLICITÎ IMMOBILIARE E RELATIVI INTERESSI')"
        sql &= vbCrLf & ", ('T93T','Erario','AAAA',1,0,'1 Obbligatorio', 0, 'TASSE IPOTECARIE DOVUTE PER LA PRESENTAZIONE DELLE FORMALITÎ IPOTECARIE, NONCHŸ PER LA RICHIESTA DI CERTIFICAZIONI E COPIE DI ATTI E RELATIVI INTERESSI')"
        sql &= vbCrLf & ", ('T94T','Erario','AAAA',1,0,'3 Non compilare', 0, 'SANZIONI PER RAVVEDIMENTO OPEROSO CORRELATE ALLA RITARDATA PRESENTAZIONE DELLE FORMALITÎ NEI REGISTRI IMMOBILIARI')"
        sql &= vbCrLf & ", ('T95T','Erario','AAAA',1,0,'3 Non compilare', 0, 'VENDITA MAPPE')"
        sql &= vbCrLf & ", ('T96T','Erario','AAAA',1,0,'3 Non compilare', 0, 'RIMBORSI SPESE PER VERIFICHE STRAORDINARIE')"
        sql &= vbCrLf & ", ('T97T','Erario','AAAA',1,0,'3 Non compilare', 0, 'RECUPERO SPESE PER VOLTURE CATASTALI FATTE DALL`UFFICIO')"
        sql &= vbCrLf & ", ('T98T','Erario','AAAA',1,0,'3 Non compilare', 0, 'TRIBUTI SPECIALI CATASTALI DOVUTI PER GLI ADEMPIMENTI CONNESSI ALLAGGIORNAMENTO DEI CATASTI E DELLANAGRAFE TRIBUTARIA, NONCHŸ PER LA RICHIESTA DI CERTIFICAZIONI, COPIE ED ESTRATTI CATASTALI E RELATIVI INTERESSI')"
        sql &= vbCrLf & ", ('T99T','Erario','AAAA',1,0,'3 Non compilare', 0, 'SANZIONI PER RAVVEDIMENTO OPEROSO CORRELATE ALLA RITARDATA PRESENTAZIONE DEGLI ATTI DI AGGIORNAMENTO CATASTALE')"
        ' TA07 and TA15 reuse the area suffixes 07 (FVG) and 15 (SARDEGNA) from the BD, CC, CG and
        ' MB groups. No other area number appears with TA.
        sql &= vbCrLf & ", ('TA07','Erario','AAAA',0,0,'3 Non compilare', 0, 'RIVERSAMENTO TELEMATICO BOLLO AUTO TRAMITE I24 - REGIONE FRIULI V.G.')"
        sql &= vbCrLf & ", ('TA15','Erario','AAAA',0,0,'3 Non compilare', 0, 'RIVERSAMENTO TELEMATICO DEL BOLLO AUTO TRAMITE I24 - REGIONE SARDEGNA')"
        ' TABB and TABF come after TA15 because the digit '1' sorts before the letter 'B' at the
        ' third character.
        sql &= vbCrLf & ", ('TABB','Erario','AAAA',0,0,'3 Non compilare', 0, 'COMMISSIONI RISCOSSIONE BOLLO')"
        ' TABF is the last tuple, so no comma follows it. The string ends at its closing
        ' parenthesis, without a terminator. A new final row goes on its own ', (...)' line
        ' between this one and the Execute call.
        sql &= vbCrLf & ", ('TABF','Erario','AAAA',0,0,'3 Non compilare', 0, 'COMMISSIONI PER RIVERSAMENTO INTERMEDIARI')"
        ' The whole list, about two hundred rows, goes to the database in one Execute call. If any
        ' single row is rejected, the error handler receives the complete statement, not just the
        ' failing row.
        cn.Execute(sql)
        ' Without Exit Sub a successful run would fall through into the handler and log a
        ' statement that did not fail. Resume Next from the handler also lands here, so every path
        ' leaves the method through this line.
        Exit Sub

' Reached for any error raised after On Error GoTo. In practice that is the Execute call, because
' the lines before it only concatenate strings.
ERR_CaricaTabellaVersamenti:
        ' Saves the full INSERT text as built so far, so the load can be inspected or run again by
        ' hand. When Execute is the failing call, this is the complete statement.
        SalvaInTxtComando(sql)
        ' Resume Next clears the error and continues at the line after the one that failed. After
        ' a failed Execute that is Exit Sub, so the method returns normally and the database error
        ' is reported only through the log. If the error came from a line earlier in the method,
        ' building would continue from the following line.
        Resume Next
    End Sub
End Module
