' Seeds lookup tables for electronic invoicing by building multi-row SQL statements in the shared
' string sql and running them through the shared ADODB connection cn. Two routines add rows to
' FE_NaturaGiuridica and FE_CodiciDiCarica, which must already exist, because nothing here creates
' them. A third routine drops and rebuilds six smaller code tables, creating and filling each one
' in a single batch. Each routine overwrites sql, so afterwards it holds only the last statement
' built. Errors never reach the caller: the first two routines pass the failing statement to
' SalvaInTxtComando, while the third simply moves on.
Option Strict Off
Option Explicit On
Imports ADODB
Partial Module AgenziaDelleEntrateDati

    ''' <summary>
    ''' All legal-nature codes go in one INSERT statement, so an error in any row makes the whole
    ''' statement fail rather than load part of the list. Nothing here deletes existing rows, so a
    ''' second call tries to add every code again.
    ''' </summary>
    Public Sub CaricaFE_NaturaGiuridica()
        ' On error, the handler saves the statement text and Resume Next continues with the line
        ' after the one that failed. After a failed Execute that line is Exit Sub, so the sub
        ' returns normally.
        On Error GoTo Errore
        ' Each continuation starts with vbCrLf, so the saved command text keeps one row per line;
        ' the database treats the line breaks as whitespace.
        sql = "INSERT INTO FE_NaturaGiuridica ("
        sql = sql & vbCrLf & "  Codice"
        sql = sql & vbCrLf & " , Descrizione"
        sql = sql & vbCrLf & " , Residente"
        sql = sql & vbCrLf & ") VALUES "
        ' Rows are (Codice, Descrizione, Residente), and each description repeats the code as its
        ' prefix: code 7 becomes '7. Consorzi con personalità giuridica'. Every row after the
        ' first begins with a comma, and any new row must keep it.
        sql = sql & vbCrLf & "  (1,'1. Società in accomandita per azioni',1)"
        sql = sql & vbCrLf & " , (2,'2. Società a responsabilità limitata',1)"
        sql = sql & vbCrLf & " , (3,'3. Società per azioni',1)"
        sql = sql & vbCrLf & " , (4,'4. Società cooperative e loro consorzi iscritti nei registri prefettizi e nello schedario della cooperazione',1)"
        sql = sql & vbCrLf & " , (5,'5. Altre società cooperative',1)"
        sql = sql & vbCrLf & " , (6,'6. Mutue assicuratrici',1)"
        sql = sql & vbCrLf & " , (7,'7. Consorzi con personalità giuridica',1)"
        sql = sql & vbCrLf & " , (8,'8. Associazioni riconosciute',1)"
        sql = sql & vbCrLf & " , (9,'9. Fondazioni',1)"
        sql = sql & vbCrLf & " , (10,'10. Altri enti ed istituti con personalità giuridica',1)"
        sql = sql & vbCrLf & " , (11,'11. Consorzi senza personalità giuridica',1)"
        sql = sql & vbCrLf & " , (12,'12. Associazioni non riconosciute e comitati',1)"
        sql = sql & vbCrLf & " , (13,'13. Altre organizzazioni di persone o di beni senza personalità giuridica (escluse le comunioni)',1)"
        sql = sql & vbCrLf & " , (14,'14. Enti pubblici economici',1)"
        sql = sql & vbCrLf & " , (15,'15. Enti pubblici non economici',1)"
        sql = sql & vbCrLf & " , (16,'16. Casse mutue e fondi di previdenza, assistenza, pensioni o simili con o senza personalità giuridica',1)"
        sql = sql & vbCrLf & " , (17,'17. Opere pie e società di mutuo soccorso',1)"
        sql = sql & vbCrLf & " , (18,'18. Enti ospedalieri',1)"
        sql = sql & vbCrLf & " , (19,'19. Enti ed istituti di previdenza e di assistenza sociale',1)"
        sql = sql & vbCrLf & " , (20,'20. Aziende autonome di cura, soggiorno e turismo',1)"
        sql = sql & vbCrLf & " , (21,'21. Aziende regionali, provinciali, comunali e loro',1)"
        ' Apostrophes inside descriptions are the typographic ’ character. A plain ' would close
        ' the SQL string literal early and break the whole statement.
        sql = sql & vbCrLf & " , (22,'22. Società, organizzazioni ed enti costituiti all’estero non altrimenti classificabili con sede dell’amministrazione',1)"
        sql = sql & vbCrLf & " , (23,'23. Società semplici ed equiparate ai sensi dell’art. 5, comma 3, lett. b), del TUIR',1)"
        sql = sql & vbCrLf & " , (24,'24. Società in nome collettivo ed equiparate ai sensi dell’art. 5, comma 3, lett. b), del TUIR',1)"
        sql = sql & vbCrLf & " , (25,'25. Società in accomandita semplice',1)"
        sql = sql & vbCrLf & " , (26,'26. Società di armamento',1)"
        sql = sql & vbCrLf & " , (27,'27. Associazione fra artisti e professionisti',1)"
        sql = sql & vbCrLf & " , (28,'28. Aziende coniugal',1)"
        sql = sql & vbCrLf & " , (29,'29. GEIE ( Gruppi europei di interesse economico)',1)"
        ' Residente switches from 1 to 0 here. Codes 30 to 45 carry 0, while codes 1 to 29 and 50
        ' to 58 carry 1. As a result several descriptions appear twice, once under each flag
        ' value: 'Società per azioni' is both code 3 and code 37.
        sql = sql & vbCrLf & " , (30,'30. Società semplici, irregolari e di fatto',0)"
        sql = sql & vbCrLf & " , (31,'31. Società in nome collettivo',0)"
        sql = sql & vbCrLf & " , (32,'32. Società in accomandita semplice',0)"
        sql = sql & vbCrLf & " , (33,'33. Società di armamento',0)"
        sql = sql & vbCrLf & " , (34,'34. Associazioni fra professionisti',0)"
        sql = sql & vbCrLf & " , (35,'35. Società in accomandita per azioni',0)"
        sql = sql & vbCrLf & " , (36,'36. Società a responsabilità limitata',0)"
        sql = sql & vbCrLf & " , (37,'37. Società per azioni',0)"
        sql = sql & vbCrLf & " , (38,'38. Consorzi',0)"
        sql = sql & vbCrLf & " , (39,'39. Altri enti ed istituti',0)"
        sql = sql & vbCrLf & " , (40,'40. Associazioni riconosciute, non riconosciute e di fatto',0)"
        sql = sql & vbCrLf & " , (41,'41. Fondazioni',0)"
        sql = sql & vbCrLf & " , (42,'42. Opere pie e società di mutuo soccorso',0)"
        sql = sql & vbCrLf & " , (43,'43. Altre organizzazioni di persone e di beni',0)"
        sql = sql & vbCrLf & " , (44,'44. Trust',0)"
        sql = sql & vbCrLf & " , (45,'45. GEIE ( Gruppi europei di interesse economico)',0)"

        ' Numbering resumes at 50 with Residente set to 1 again; codes 46 to 49 and 53 are not
        ' among the inserted rows.
        sql = sql & vbCrLf & " , (50,'50. Società per azioni, aziende speciali e consorzi di cui agli artt. 31, 113, 114, 115 e 116 del d.lgs.',1)"
        sql = sql & vbCrLf & " , (51,'51. Condomìni',1)"
        sql = sql & vbCrLf & " , (52,'52. Depositi I.V.A. di capitali senza fine di lucro',1)"
        sql = sql & vbCrLf & " , (54,'54. Trust',1)"
        sql = sql & vbCrLf & " , (55,'55. Amministrazioni pubbliche',1)"
        sql = sql & vbCrLf & " , (56,'56. Fondazioni bancarie',1)"
        sql = sql & vbCrLf & " , (57,'57. Società europea',1)"
        sql = sql & vbCrLf & " , (58,'58. Società cooperativa europea',1)"
        ' The whole multi-row statement runs in a single round trip, so cn must already be open
        ' when this routine is called.
        cn.Execute(sql)
        Exit Sub
Errore:
        ' The text saved here is the complete INSERT, because the database call is the only step
        ' in this routine that can raise an error.
        Call SalvaInTxtComando(sql)
        Resume Next
    End Sub
    ''' <summary>
    ''' Loads the representative-role codes (Codice, Descrizione) using the same single-INSERT,
    ''' log-and-continue pattern. The table must already exist, and no existing rows are removed.
    ''' </summary>
    Public Sub CaricaFE_CodiciDiCarica()
        On Error GoTo Errore
        sql = "INSERT INTO FE_CodiciDiCarica ("
        sql = sql & vbCrLf & "  Codice"
        sql = sql & vbCrLf & " , Descrizione"
        sql = sql & vbCrLf & ") VALUES "
        ' Descriptions start with the code number followed by a space, without the dot used in
        ' FE_NaturaGiuridica.
        sql = sql & vbCrLf & "   (1,'1 Rappresentante legale, negoziale o di fatto, socio amministratore')"
        sql = sql & vbCrLf & " , (2,'2 Rappresentante di minore, inabilitato o interdetto, amministratore di sostegno, ovvero curatore dell’eredità giacente,  amministratore di eredità devoluta sotto condizione sospensiva o in favore di nascituro non ancora concepito')"
        sql = sql & vbCrLf & " , (3,'3 Curatore fallimentare')"
        sql = sql & vbCrLf & " , (4,'4 Commissario liquidatore (liquidazione coatta amministrativa ovvero amministrazione straordinaria)')"
        sql = sql & vbCrLf & " , (5,'5 Custode giudiziario (custodia giudiziaria), ovvero amministratore giudiziario in qualità di rappresentante dei beni sequestrati ovvero commissario giudiziale (amministrazione controllata)')"
        sql = sql & vbCrLf & " , (6,'6 Rappresentante fiscale di soggetto non residente')"
        sql = sql & vbCrLf & " , (7,'7 Erede')"
        sql = sql & vbCrLf & " , (8,'8 Liquidatore (liquidazione volontaria)')"
        ' Row 9 is far longer than the others, so the existing Descrizione column has to accept
        ' text of this length, or the entire insert fails.
        sql = sql & vbCrLf & " , (9,'9 Soggetto tenuto a presentare la dichiarazione ai fini IVA per conto del soggetto estinto a seguito di operazioni straordinarie o altre trasformazioni sostanziali soggettive (cessionario d’azienda, società beneficiaria, incorporante, conferitaria, ecc.); ovvero, ai fini delle imposte sui redditi, rappresentante della società beneficiaria (scissione) o della società risultante dalla fusione o incorporazione')"
        sql = sql & vbCrLf & " , (10,'10 Rappresentante fiscale di soggetto non residente con le limitazioni di cui all’art. 44, comma 3, del D.L. n. 331/1993')"
        sql = sql & vbCrLf & " , (11,'11 Soggetto esercente l’attività tutoria del minore o interdetto in relazione alla funzione istituzionale rivestita')"
        sql = sql & vbCrLf & " , (12,'12 Liquidatore (liquidazione volontaria di ditta individuale - periodo ante messa in liquidazione)')"
        sql = sql & vbCrLf & " , (13,'13 Amministratore di condominio')"
        sql = sql & vbCrLf & " , (14,'14 Soggetto che sottoscrive la dichiarazione per conto di una pubblica')"
        ' As in the previous routine, all fourteen rows are executed as one statement.
        cn.Execute(sql)
        Exit Sub
Errore:
        Call SalvaInTxtComando(sql)
        Resume Next
    End Sub

    ''' <summary>
    ''' Rebuilds six invoice code tables from scratch. Every table is dropped first and then
    ''' recreated and filled, so rerunning the routine leaves one copy of each row rather than
    ''' duplicates.
    ''' </summary>
    Public Sub AltreTabelleFatturaEl()
        ' This handler only does Resume Next, so each failed statement is skipped without logging
        ' and execution carries on with the next line.
        On Error GoTo Errore
        ' On a new database these DROPs fail because the tables do not exist yet; Resume Next lets
        ' the routine go on to the CREATE statements.
        cn.Execute("DROP TABLE FE_ModoPagamento ")
        cn.Execute("DROP TABLE FE_TipoPagamento ")
        cn.Execute("DROP TABLE FE_TipoRitenute ")
        cn.Execute("DROP TABLE FE_EsigIva ")
        cn.Execute("DROP TABLE FE_FormatoTrasmissione ")
        cn.Execute("DROP TABLE FE_FatturaTipo ")
        ' CREATE TABLE and its INSERT are sent together as one batch, separated by a line break,
        ' so the table exists before its rows arrive. If this batch fails, the error is swallowed
        ' and the routine moves on to the next table.
        sql = " CREATE TABLE FE_ModoPagamento (CODICE NVarChar(4) NULL, Descrizione NvarChar(100) NULL)"
        sql = sql & vbCrLf & "INSERT INTO FE_ModoPagamento (CODICE , Descrizione ) "
        sql = sql & vbCrLf & "VALUES"
        ' Every payment-mode description here ends with a space inside the quotes, unlike the
        ' descriptions in the other tables this routine builds.
        sql = sql & vbCrLf & " ('MP01','Contanti ')"
        sql = sql & vbCrLf & " ,('MP02','Assegno ')"
        sql = sql & vbCrLf & " ,('MP03','Assegno circolare ')"
        sql = sql & vbCrLf & " ,('MP04','Contanti presso Tesoreria ')"
        sql = sql & vbCrLf & " ,('MP05','Bonifico ')"
        sql = sql & vbCrLf & " ,('MP06','Vaglia cambiario ')"
        sql = sql & vbCrLf & " ,('MP07','Bollettino bancario ')"
        sql = sql & vbCrLf & " ,('MP08','Carta di credito ')"
        sql = sql & vbCrLf & " ,('MP09','RID ')"
        sql = sql & vbCrLf & " ,('MP10','RID utenze ')"
        sql = sql & vbCrLf & " ,('MP11','RID veloce ')"
        sql = sql & vbCrLf & " ,('MP12','Riba ')"
        sql = sql & vbCrLf & " ,('MP13','MAV ')"
        sql = sql & vbCrLf & " ,('MP14','Quietanza erario stato ')"
        sql = sql & vbCrLf & " ,('MP15','Giroconto su conti di contabilità speciale ')"
        sql = sql & vbCrLf & " ,('MP16','Domiciliazione bancaria ')"
        sql = sql & vbCrLf & " ,('MP17','Domiciliazione postale ')"
        sql = sql & vbCrLf & " ,('MP18','Bollettino di c/c postale ')"
        sql = sql & vbCrLf & " ,('MP19','Sepa direct debit ')"
        sql = sql & vbCrLf & " ,('MP20','Sepa direct debit core ')"
        sql = sql & vbCrLf & " ,('MP21','Sepa direct debit B2B ')"
        sql = sql & vbCrLf & " ,('MP22','Trattenute su somme già riscosse ')"
        cn.Execute(sql)

        ' Three payment types, TP01 to TP03, are built with the same create-then-insert batch.
        sql = " CREATE TABLE FE_TipoPagamento (CODICE NVarChar(4) NULL, Descrizione NvarChar(50) NULL)"
        sql = sql & vbCrLf & "INSERT INTO FE_TipoPagamento (CODICE , Descrizione )"
        sql = sql & vbCrLf & "VALUES"
        sql = sql & vbCrLf & " ('TP01','Pagamento a Rate')"
        sql = sql & vbCrLf & " ,('TP02','Pagamento a Saldo')"
        sql = sql & vbCrLf & " ,('TP03','Anticipo')"
        cn.Execute(sql)

        ' Withholding codes run from RT01 to RT06. Descrizione is NvarChar(40), which holds the
        ' longest entry, 'Altro contributo previdenziale'.
        sql = " CREATE TABLE FE_TipoRitenute (CODICE NVarChar(4) NULL, Descrizione NvarChar(40) NULL)"
        sql = sql & vbCrLf & "INSERT INTO FE_TipoRitenute (CODICE , Descrizione )"
        sql = sql & vbCrLf & "VALUES"
        sql = sql & vbCrLf & " ('RT01','Ritenuta persone fisiche')"
        sql = sql & vbCrLf & " ,('RT02','Ritenuta persone giuridiche')"
        sql = sql & vbCrLf & " ,('RT03','Contributo INPS')"
        sql = sql & vbCrLf & " ,('RT04','Contributo ENASARCO')"
        sql = sql & vbCrLf & " ,('RT05','Contributo ENPAM')"
        sql = sql & vbCrLf & " ,('RT06','Altro contributo previdenziale')"
        cn.Execute(sql)

        sql = " CREATE TABLE FE_EsigIva (CODICE NVarChar(1) NULL, Descrizione NvarChar(25) NULL)"
        sql = sql & vbCrLf & "INSERT INTO FE_EsigIva (CODICE , Descrizione ) "
        sql = sql & vbCrLf & "VALUES"
        sql = sql & vbCrLf & " ('D','Esigibilità differita')"
        sql = sql & vbCrLf & " ,('I','Esigibilità immediata')"
        sql = sql & vbCrLf & " ,('S','Scissione dei pagamenti')"
        cn.Execute(sql)

        ' Formato is a third column: FPA12 and FPR12 both store 'V.20XX', while FSM10 stores its
        ' own code.
        sql = " CREATE TABLE FE_FormatoTrasmissione (CODICE NVarChar(5) NULL, Descrizione NvarChar(25) NULL, Formato NvarChar(6) NULL)"
        sql = sql & vbCrLf & "INSERT INTO FE_FormatoTrasmissione (CODICE , Descrizione, Formato  ) VALUES"
        sql = sql & vbCrLf & " ('FPA12','Fattura verso PA','V.20XX')"
        sql = sql & vbCrLf & ",('FPR12','Fattura verso privati','V.20XX')"
        sql = sql & vbCrLf & ",('FSM10','Fattura semplificata','FSM10')"
        cn.Execute(sql)

        ' Debito is Not Null with a default of 1. TD04 (Nota di Credito) is the only row inserted
        ' with 0; every other document type gets 1.
        sql = " CREATE TABLE FE_FatturaTipo (CODICE NVarChar(4), Descrizione NvarChar(150), Debito Bit Not Null default 1)"
        sql = sql & vbCrLf & "INSERT INTO FE_FatturaTipo (CODICE , Descrizione , Debito ) VALUES"
        ' TD01 to TD27 are written with a trailing space inside the quotes, while TD28 is written
        ' without one.
        sql = sql & vbCrLf & " ('TD01 ','Fattura',1)"
        sql = sql & vbCrLf & " ,('TD02 ','Acconto/Anticipo su fattura',1)"
        sql = sql & vbCrLf & " ,('TD03 ','Acconto/Anticipo su parcella',1)"
        sql = sql & vbCrLf & " ,('TD04 ','Nota di Credito',0)"
        sql = sql & vbCrLf & " ,('TD05 ','Nota di Debito',1)"
        sql = sql & vbCrLf & " ,('TD06 ','Parcella',1)"
        sql = sql & vbCrLf & " ,('TD16 ','Integrazione fattura reverse charge interno',1)"
        sql = sql & vbCrLf & " ,('TD17 ','Integrazione/autofattura per acquisto servizi dall’estero',1)"
        sql = sql & vbCrLf & " ,('TD18 ','Integrazione per acquisto di beni intracomunitari',1)"
        sql = sql & vbCrLf & " ,('TD19 ','Integrazione/autofattura per acquisto di beni ex art.17 c.2 DPR 633/72',1)"
        sql = sql & vbCrLf & " ,('TD20 ','Autofattura per regolarizzazione e integrazione delle fatture (ex art.6 c.8 e 9-bis d.lgs. 471/97 o art.46 c.5 D.L. 331/93)',1)"
        sql = sql & vbCrLf & " ,('TD21 ','Autofattura per splafonamento',1)"
        sql = sql & vbCrLf & " ,('TD22 ','Estrazione beni da Deposito IVA',1)"
        sql = sql & vbCrLf & " ,('TD23 ','Estrazione beni da Deposito IVA con versamento dell’IVA',1)"
        sql = sql & vbCrLf & " ,('TD24 ','Fattura differita di cui all’art.21, comma 4, terzo periodo lett. a) DPR 633/72',1)"
        sql = sql & vbCrLf & " ,('TD25 ','Fattura differita di cui all’art.21, comma 4, terzo periodo lett. b) DPR 633/72 80',1)"
        sql = sql & vbCrLf & " ,('TD26 ','Cessione di beni ammortizzabili e per passaggi interni (ex art.36 DPR 633/72)',1)"
        sql = sql & vbCrLf & " ,('TD27 ','Fattura per autoconsumo o per cessioni gratuite senza rivalsa',1)"
        sql = sql & vbCrLf & " ,('TD28','Acquisti da San Marino con IVA (fattura cartacea)',1)"
        cn.Execute(sql)
        ' Exit Sub keeps normal flow from falling through into the handler label below.
        Exit Sub
Errore:
        ' Resume Next returns to the statement after the one that failed. A failure in one table's
        ' block therefore never stops the remaining tables from being dropped, created or filled.
        Resume Next
    End Sub


End Module
