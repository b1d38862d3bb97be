' Fills two lookup tables, FE_NaturaGiuridica and FE_CodiciDiCarica, with fixed code/description
' rows. Each procedure builds one multi-row INSERT in the shared sql variable and runs it through
' the shared cn connection. If the statement fails, that same text is handed to SalvaInTxtComando.
' The two procedures share no data beyond sql and cn, so they can be called in either order, but
' each overwrites whatever sql held before.
Partial Module AgenziaDelleEntrateDati

  ''' <summary>
  ''' Loads the legal-nature codes, each with a Residente flag: 1 for codes 1–29 and 50–58, 0 for
  ''' codes 30–45. Callers must have cn open and FE_NaturaGiuridica created, because no check
  ''' precedes the Execute.
  ''' </summary>
  Public Sub CaricaFE_NaturaGiuridica()
    On Error GoTo errHandler

    ' sql is assigned, not appended, here, so text left by an earlier call is discarded. Each
    ' later line starts with vbCrLf, keeping one row per line in the text that SalvaInTxtComando
    ' receives on failure.
    sql = "INSERT INTO FE_NaturaGiuridica ("
    sql = sql & vbCrLf & "  Codice"
    sql = sql & vbCrLf & " , Descrizione"
    sql = sql & vbCrLf & " , Residente"
    sql = sql & vbCrLf & ") VALUES "
    ' From here the lines use "sql + vbCrLf & ...". Since & binds after +, this reads as (sql +
    ' vbCrLf) & "...", and with all operands strings it gives the same text as the & form used
    ' above. Each description repeats its code as a prefix, for example code 3 becomes '3. Società
    ' per azioni'.
    sql = sql + vbCrLf & "  (1,'1. Società in accomandita per azioni',1)"
    sql = sql + vbCrLf & " , (2,'2. Società a responsabilità limitata',1)"
    sql = sql + vbCrLf & " , (3,'3. Società per azioni',1)"
    sql = sql + vbCrLf & " , (4,'4. Società cooperative e loro consorzi iscritti nei registri prefettizi e nello schedario della cooperazione',1)"
    sql = sql + vbCrLf & " , (5,'5. Altre società cooperative',1)"
    sql = sql + vbCrLf & " , (6,'6. Mutue assicuratrici',1)"
    sql = sql + vbCrLf & " , (7,'7. Consorzi con personalità giuridica',1)"
    sql = sql + vbCrLf & " , (8,'8. Associazioni riconosciute',1)"
    sql = sql + vbCrLf & " , (9,'9. Fondazioni',1)"
    sql = sql + vbCrLf & " , (10,'10. Altri enti ed istituti con personalità giuridica',1)"
    sql = sql + vbCrLf & " , (11,'11. Consorzi senza personalità giuridica',1)"
    sql = sql + vbCrLf & " , (12,'12. Associazioni non riconosciute e comitati',1)"
    sql = sql + vbCrLf & " , (13,'13. Altre organizzazioni di persone o di beni senza personalità giuridica (escluse le comunioni)',1)"
    sql = sql + vbCrLf & " , (14,'14. Enti pubblici economici',1)"
    sql = sql + vbCrLf & " , (15,'15. Enti pubblici non economici',1)"
    sql = sql + vbCrLf & " , (16,'16. Casse mutue e fondi di previdenza, assistenza, pensioni o simili con o senza personalità giuridica',1)"
    sql = sql + vbCrLf & " , (17,'17. Opere pie e società di mutuo soccorso',1)"
    sql = sql + vbCrLf & " , (18,'18. Enti ospedalieri',1)"
    sql = sql + vbCrLf & " , (19,'19. Enti ed istituti di previdenza e di assistenza sociale',1)"
    sql = sql + vbCrLf & " , (20,'20. Aziende autonome di cura, soggiorno e turismo',1)"
    sql = sql + vbCrLf & " , (21,'21. Aziende regionali, provinciali, comunali e loro',1)"
    ' The apostrophes inside descriptions are typographic (’) rather than ASCII ('), so they do
    ' not end the SQL string literal early.
    sql = sql + vbCrLf & " , (22,'22. Società, organizzazioni ed enti costituiti all’estero non altrimenti classificabili con sede dell’amministrazione',1)"
    sql = sql + vbCrLf & " , (23,'23. Società semplici ed equiparate ai sensi dell’art. 5, comma 3, lett. b), del TUIR',1)"
    sql = sql + vbCrLf & " , (24,'24. Società in nome collettivo ed equiparate ai sensi dell’art. 5, comma 3, lett. b), del TUIR',1)"
    sql = sql + vbCrLf & " , (25,'25. Società in accomandita semplice',1)"
    sql = sql + vbCrLf & " , (26,'26. Società di armamento',1)"
    sql = sql + vbCrLf & " , (27,'27. Associazione fra artisti e professionisti',1)"
    sql = sql + vbCrLf & " , (28,'28. Aziende coniugal',1)"
    sql = sql + vbCrLf & " , (29,'29. GEIE ( Gruppi europei di interesse economico)',1)"
    ' Codes 30–45 reuse several names from the Residente = 1 block under new codes with the flag
    ' set to 0. For example, 'Società in accomandita semplice' appears as code 25 with flag 1 and
    ' as code 32 with flag 0. A lookup must therefore key on Codice, not on Descrizione.
    sql = sql + vbCrLf & " , (30,'30. Società semplici, irregolari e di fatto',0)"
    sql = sql + vbCrLf & " , (31,'31. Società in nome collettivo',0)"
    sql = sql + vbCrLf & " , (32,'32. Società in accomandita semplice',0)"
    sql = sql + vbCrLf & " , (33,'33. Società di armamento',0)"
    sql = sql + vbCrLf & " , (34,'34. Associazioni fra professionisti',0)"
    sql = sql + vbCrLf & " , (35,'35. Società in accomandita per azioni',0)"
    sql = sql + vbCrLf & " , (36,'36. Società a responsabilità limitata',0)"
    sql = sql + vbCrLf & " , (37,'37. Società per azioni',0)"
    sql = sql + vbCrLf & " , (38,'38. Consorzi',0)"
    sql = sql + vbCrLf & " , (39,'39. Altri enti ed istituti',0)"
    sql = sql + vbCrLf & " , (40,'40. Associazioni riconosciute, non riconosciute e di fatto',0)"
    sql = sql + vbCrLf & " , (41,'41. Fondazioni',0)"
    sql = sql + vbCrLf & " , (42,'42. Opere pie e società di mutuo soccorso',0)"
    sql = sql + vbCrLf & " , (43,'43. Altre organizzazioni di persone e di beni',0)"
    sql = sql + vbCrLf & " , (44,'44. Trust',0)"
    sql = sql + vbCrLf & " , (45,'45. GEIE ( Gruppi europei di interesse economico)',0)"

    ' The sequence jumps from 45 to 50 and skips 53, so no rows are inserted for codes 46–49 or
    ' 53.
    sql = sql + vbCrLf & " , (50,'50. Società per azioni, aziende speciali e consorzi di cui agli artt. 31, 113, 114, 115 e 116 del d.lgs.',1)"
    sql = sql + vbCrLf & " , (51,'51. Condomìni',1)"
    sql = sql + vbCrLf & " , (52,'52. Depositi I.V.A. di capitali senza fine di lucro',1)"
    sql = sql + vbCrLf & " , (54,'54. Trust',1)"
    sql = sql + vbCrLf & " , (55,'55. Amministrazioni pubbliche',1)"
    sql = sql + vbCrLf & " , (56,'56. Fondazioni bancarie',1)"
    sql = sql + vbCrLf & " , (57,'57. Società europea',1)"
    sql = sql + vbCrLf & " , (58,'58. Società cooperativa europea',1)"

    ' All rows go to the database in a single Execute call. Running the procedure again on a table
    ' that already holds these codes sends the same keys a second time, and anything the database
    ' rejects goes to errHandler.
    cn.Execute(sql)
    Exit Sub
' On any error, the statement text is passed to SalvaInTxtComando. Resume Next then continues at
' the line after the one that failed, normally Exit Sub, so the error is not raised to the caller.
errHandler:
    SalvaInTxtComando(sql)
    Resume Next
  End Sub

  ''' <summary>
  ''' Loads the signer role codes 1–14 with descriptions only; this table has no Residente column.
  ''' </summary>
  Public Sub CaricaFE_CodiciDiCarica()
    On Error GoTo errHandler

    sql = "INSERT INTO FE_CodiciDiCarica ("
    sql = sql & vbCrLf & "  Codice"
    sql = sql & vbCrLf & " , Descrizione"
    sql = sql & vbCrLf & ") VALUES "
    sql = sql & vbCrLf & "   (1,'1 Rappresentante legale, negoziale o di fatto, socio amministratore')"
    sql = sql & vbCrLf & " , (2,'2 Rappresentante di minore, inabilitato o interdetto, amministratore di sostegno, ovvero curatore dell’eredità giacente,  amministratore di eredità devoluta sotto condizione sospensiva o in favore di nascituro non ancora concepito')"
    sql = sql & vbCrLf & " , (3,'3 Curatore fallimentare')"
    sql = sql & vbCrLf & " , (4,'4 Commissario liquidatore (liquidazione coatta amministrativa ovvero amministrazione straordinaria)')"
    sql = sql & vbCrLf & " , (5,'5 Custode giudiziario (custodia giudiziaria), ovvero amministratore giudiziario in qualità di rappresentante dei beni sequestrati ovvero commissario giudiziale (amministrazione controllata)')"
    sql = sql & vbCrLf & " , (6,'6 Rappresentante fiscale di soggetto non residente')"
    sql = sql & vbCrLf & " , (7,'7 Erede')"
    sql = sql & vbCrLf & " , (8,'8 Liquidatore (liquidazione volontaria)')"
    sql = sql & vbCrLf & " , (9,'9 Soggetto tenuto a presentare la dichiarazione ai fini IVA per conto del soggetto estinto a seguito di operazioni straordinarie o altre trasformazioni sostanziali soggettive (cessionario d’azienda, società beneficiaria, incorporante, conferitaria, ecc.); ovvero, ai fini delle imposte sui redditi, rappresentante della società beneficiaria (scissione) o della società risultante dalla fusione o incorporazione')"
    sql = sql & vbCrLf & " , (10,'10 Rappresentante fiscale di soggetto non residente con le limitazioni di cui all’art. 44, comma 3, del D.L. n. 331/1993')"
    sql = sql & vbCrLf & " , (11,'11 Soggetto esercente l’attività tutoria del minore o interdetto in relazione alla funzione istituzionale rivestita')"
    sql = sql & vbCrLf & " , (12,'12 Liquidatore (liquidazione volontaria di ditta individuale - periodo ante messa in liquidazione)')"
    sql = sql & vbCrLf & " , (13,'13 Amministratore di condominio')"
    sql = sql & vbCrLf & " , (14,'14 Soggetto che sottoscrive la dichiarazione per conto di una pubblica')"

    ' Same pattern as above: one multi-row INSERT, and on failure the text goes to
    ' SalvaInTxtComando and control resumes after the failing line.
    cn.Execute(sql)
    Exit Sub
errHandler:
    SalvaInTxtComando(sql)
    Resume Next
  End Sub

End Module
