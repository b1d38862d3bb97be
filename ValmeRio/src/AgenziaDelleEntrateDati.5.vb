' Fills the F24_EntiRiscossione lookup table with a fixed list of collection bodies, one row per
' province, in a single call. The procedure assembles one multi-row INSERT statement in the shared
' sql variable and runs it on the shared cn connection. If anything raises a runtime error, the
' statement text is passed to SalvaInTxtComando and the procedure ends without passing the error
' on to its caller. Each row carries a numeric Codice, a combined display label, the body name and
' the province name. The label always has the form "<Prov> = <Ente>".
Partial Module AgenziaDelleEntrateDati

    Public Sub CaricaEntiRiscossione()
        ' Any runtime error from here on jumps to the errori label. That includes a failure inside
        ' cn.Execute, so errors never reach the caller and a failed load looks the same as a
        ' successful one.
        On Error GoTo errori

        ' A plain assignment starts the statement, so any text left in the shared sql variable by
        ' earlier code is discarded. After the procedure returns, sql still holds this full
        ' INSERT, which the error path depends on.
        sql = "INSERT INTO F24_EntiRiscossione ("
        sql = sql & vbCrLf & " Codice"
        sql = sql & vbCrLf & " , EnteRiscossione"
        sql = sql & vbCrLf & " , Ente"
        sql = sql & vbCrLf & " , Prov "
        ' The vbCrLf breaks only lay out the text over several lines. They change nothing for the
        ' database, but they keep the statement readable when the error path writes it out as
        ' text.
        sql = sql & vbCrLf & ") VALUES "
        ' Each tuple follows the column order listed above: Codice, EnteRiscossione, Ente, Prov.
        ' The label is built by hand from the other two text fields. For example, if Prov were X
        ' and Ente were Y, EnteRiscossione would be "X = Y". Keep the three values in step when
        ' editing a row. Every row after this one starts with a comma, so a row can be added or
        ' removed without touching its neighbours.
        sql = sql & vbCrLf & "  (1,'ALESSANDRIA = EQUITALIA NORD S.p.A.', 'EQUITALIA NORD S.p.A.', 'ALESSANDRIA')"
        ' The Codice values go up in gaps rather than one by one (1, 3, 5, 7, 8, 10, ...). They
        ' are stored exactly as written and are not generated by the database.
        sql = sql & vbCrLf & " , (3,'ANCONA = EQUITALIA CENTRO S.p.A.', 'EQUITALIA CENTRO S.p.A.', 'ANCONA')"
        sql = sql & vbCrLf & " , (5,'AOSTA = EQUITALIA NORD S.p.A.', 'EQUITALIA NORD S.p.A.', 'AOSTA')"
        sql = sql & vbCrLf & " , (7,'AREZZO = EQUITALIA CENTRO S.p.A.', 'EQUITALIA CENTRO S.p.A.', 'AREZZO')"
        sql = sql & vbCrLf & " , (8,'ASCOLI PICENO = EQUITALIA CENTRO S.p.A.', 'EQUITALIA CENTRO S.p.A.', 'ASCOLI PICENO')"
        sql = sql & vbCrLf & " , (10,'ASTI = EQUITALIA NORD S.p.A.', 'EQUITALIA NORD S.p.A.', 'ASTI')"
        sql = sql & vbCrLf & " , (12,'AVELLINO = EQUITALIA SUD S.p.A.', 'EQUITALIA SUD S.p.A.', 'AVELLINO')"
        sql = sql & vbCrLf & " , (14,'BARI = EQUITALIA SUD S.p.A.', 'EQUITALIA SUD S.p.A.', 'BARI')"
        sql = sql & vbCrLf & " , (16,'BELLUNO = EQUITALIA NORD S.p.A.', 'EQUITALIA NORD S.p.A.', 'BELLUNO')"
        sql = sql & vbCrLf & " , (17,'BENEVENTO = EQUITALIA SUD S.p.A.', 'EQUITALIA SUD S.p.A.', 'BENEVENTO')"
        sql = sql & vbCrLf & " , (19,'BERGAMO = EQUITALIA NORD S.p.A.', 'EQUITALIA NORD S.p.A.', 'BERGAMO')"
        sql = sql & vbCrLf & " , (20,'BOLOGNA = EQUITALIA CENTRO S.p.A.', 'EQUITALIA CENTRO S.p.A.', 'BOLOGNA')"
        sql = sql & vbCrLf & " , (21,'BOLZANO = EQUITALIA NORD S.p.A.', 'EQUITALIA NORD S.p.A.', 'BOLZANO')"
        sql = sql & vbCrLf & " , (22,'BRESCIA = EQUITALIA NORD S.p.A.', 'EQUITALIA NORD S.p.A.', 'BRESCIA')"
        sql = sql & vbCrLf & " , (24,'BRINDISI = EQUITALIA SUD S.p.A.', 'EQUITALIA SUD S.p.A.', 'BRINDISI')"
        sql = sql & vbCrLf & " , (25,'CAGLIARI = EQUITALIA CENTRO S.p.A.', 'EQUITALIA CENTRO S.p.A.', 'CAGLIARI')"
        sql = sql & vbCrLf & " , (27,'CAMPOBASSO = EQUITALIA SUD S.p.A.', 'EQUITALIA SUD S.p.A.', 'CAMPOBASSO')"
        sql = sql & vbCrLf & " , (28,'CASERTA = EQUITALIA SUD S.p.A.', 'EQUITALIA SUD S.p.A.', 'CASERTA')"
        sql = sql & vbCrLf & " , (30,'CATANZARO = EQUITALIA SUD S.p.A.', 'EQUITALIA SUD S.p.A.', 'CATANZARO')"
        sql = sql & vbCrLf & " , (32,'CHIETI = EQUITALIA CENTRO S.p.A.', 'EQUITALIA CENTRO S.p.A.', 'CHIETI')"
        sql = sql & vbCrLf & " , (33,'COMO = EQUITALIA NORD S.p.A.', 'EQUITALIA NORD S.p.A.', 'COMO')"
        sql = sql & vbCrLf & " , (34,'COSENZA = EQUITALIA SUD S.p.A.', 'EQUITALIA SUD S.p.A.', 'COSENZA')"
        sql = sql & vbCrLf & " , (35,'CREMONA = EQUITALIA NORD S.p.A.', 'EQUITALIA NORD S.p.A.', 'CREMONA')"
        sql = sql & vbCrLf & " , (37,'CUNEO = EQUITALIA NORD S.p.A.', 'EQUITALIA NORD S.p.A.', 'CUNEO')"
        sql = sql & vbCrLf & " , (39,'FERRARA = EQUITALIA CENTRO S.p.A.', 'EQUITALIA CENTRO S.p.A.', 'FERRARA')"
        sql = sql & vbCrLf & " , (41,'FIRENZE = EQUITALIA CENTRO S.p.A.', 'EQUITALIA CENTRO S.p.A.', 'FIRENZE')"
        sql = sql & vbCrLf & " , (43,'FOGGIA = EQUITALIA SUD S.p.A.', 'EQUITALIA SUD S.p.A.', 'FOGGIA')"
        ' A backtick stands in for the apostrophe in the province name. A real single quote would
        ' close the SQL string literal at that point and break the whole statement, since no quote
        ' escaping is done anywhere in this procedure.
        sql = sql & vbCrLf & " , (45,'FORLI`-CESENA = EQUITALIA CENTRO S.p.A.', 'EQUITALIA CENTRO S.p.A.', 'FORLI`-CESENA')"
        sql = sql & vbCrLf & " , (47,'FROSINONE = EQUITALIA SUD S.p.A.', 'EQUITALIA SUD S.p.A.', 'FROSINONE')"
        sql = sql & vbCrLf & " , (48,'GENOVA = EQUITALIA NORD S.p.A.', 'EQUITALIA NORD S.p.A.', 'GENOVA')"
        sql = sql & vbCrLf & " , (50,'GORIZIA = EQUITALIA NORD S.p.A.', 'EQUITALIA NORD S.p.A.', 'GORIZIA')"
        sql = sql & vbCrLf & " , (51,'GROSSETO = EQUITALIA CENTRO S.p.A.', 'EQUITALIA CENTRO S.p.A.', 'GROSSETO')"
        sql = sql & vbCrLf & " , (52,'IMPERIA = EQUITALIA NORD S.p.A.', 'EQUITALIA NORD S.p.A.', 'IMPERIA')"
        sql = sql & vbCrLf & " , (53,'ISERNIA = EQUITALIA SUD S.p.A.', 'EQUITALIA SUD S.p.A.', 'ISERNIA')"
        ' This is the same backtick substitution. Any new name that contains an apostrophe needs
        ' the same treatment, or the quote must be doubled.
        sql = sql & vbCrLf & " , (54,'L`AQUILA = EQUITALIA CENTRO S.p.A.', 'EQUITALIA CENTRO S.p.A.', 'L`AQUILA')"
        sql = sql & vbCrLf & " , (56,'LA SPEZIA = EQUITALIA NORD S.p.A.', 'EQUITALIA NORD S.p.A.', 'LA SPEZIA')"
        sql = sql & vbCrLf & " , (57,'LATINA = EQUITALIA SUD S.p.A.', 'EQUITALIA SUD S.p.A.', 'LATINA')"
        sql = sql & vbCrLf & " , (59,'LECCE = EQUITALIA SUD S.p.A.', 'EQUITALIA SUD S.p.A.', 'LECCE')"
        sql = sql & vbCrLf & " , (61,'LIVORNO = EQUITALIA CENTRO S.p.A.', 'EQUITALIA CENTRO S.p.A.', 'LIVORNO')"
        sql = sql & vbCrLf & " , (62,'LUCCA = EQUITALIA CENTRO S.p.A.', 'EQUITALIA CENTRO S.p.A.', 'LUCCA')"
        sql = sql & vbCrLf & " , (63,'MACERATA = EQUITALIA CENTRO S.p.A.', 'EQUITALIA CENTRO S.p.A.', 'MACERATA')"
        sql = sql & vbCrLf & " , (64,'MANTOVA = EQUITALIA NORD S.p.A.', 'EQUITALIA NORD S.p.A.', 'MANTOVA')"
        sql = sql & vbCrLf & " , (66,'MASSA CARRARA = EQUITALIA CENTRO S.p.A.', 'EQUITALIA CENTRO S.p.A.', 'MASSA CARRARA')"
        sql = sql & vbCrLf & " , (67,'MATERA = EQUITALIA SUD S.p.A.', 'EQUITALIA SUD S.p.A.', 'MATERA')"
        sql = sql & vbCrLf & " , (68,'MILANO = EQUITALIA NORD S.p.A.', 'EQUITALIA NORD S.p.A.', 'MILANO')"
        sql = sql & vbCrLf & " , (70,'MODENA = EQUITALIA CENTRO S.p.A.', 'EQUITALIA CENTRO S.p.A.', 'MODENA')"
        sql = sql & vbCrLf & " , (71,'NAPOLI = EQUITALIA SUD S.p.A.', 'EQUITALIA SUD S.p.A.', 'NAPOLI')"
        sql = sql & vbCrLf & " , (73,'NOVARA = EQUITALIA NORD S.p.A.', 'EQUITALIA NORD S.p.A.', 'NOVARA')"
        sql = sql & vbCrLf & " , (74,'NUORO = EQUITALIA CENTRO S.p.A.', 'EQUITALIA CENTRO S.p.A.', 'NUORO')"
        sql = sql & vbCrLf & " , (75,'ORISTANO = EQUITALIA CENTRO S.p.A.', 'EQUITALIA CENTRO S.p.A.', 'ORISTANO')"
        sql = sql & vbCrLf & " , (77,'PADOVA = EQUITALIA NORD S.p.A.', 'EQUITALIA NORD S.p.A.', 'PADOVA')"
        sql = sql & vbCrLf & " , (78,'PARMA = EQUITALIA CENTRO S.p.A.', 'EQUITALIA CENTRO S.p.A.', 'PARMA')"
        sql = sql & vbCrLf & " , (79,'PAVIA = EQUITALIA NORD S.p.A.', 'EQUITALIA NORD S.p.A.', 'PAVIA')"
        sql = sql & vbCrLf & " , (80,'PERUGIA = EQUITALIA CENTRO S.p.A.', 'EQUITALIA CENTRO S.p.A.', 'PERUGIA')"
        sql = sql & vbCrLf & " , (82,'PESARO E URBINO = EQUITALIA CENTRO S.p.A.', 'EQUITALIA CENTRO S.p.A.', 'PESARO E URBINO')"
        sql = sql & vbCrLf & " , (83,'PESCARA = EQUITALIA CENTRO S.p.A.', 'EQUITALIA CENTRO S.p.A.', 'PESCARA')"
        sql = sql & vbCrLf & " , (85,'PIACENZA = EQUITALIA CENTRO S.p.A.', 'EQUITALIA CENTRO S.p.A.', 'PIACENZA')"
        sql = sql & vbCrLf & " , (87,'PISA = EQUITALIA CENTRO S.p.A.', 'EQUITALIA CENTRO S.p.A.', 'PISA')"
        sql = sql & vbCrLf & " , (89,'PISTOIA = EQUITALIA CENTRO S.p.A.', 'EQUITALIA CENTRO S.p.A.', 'PISTOIA')"
        sql = sql & vbCrLf & " , (91,'PORDENONE = EQUITALIA NORD S.p.A.', 'EQUITALIA NORD S.p.A.', 'PORDENONE')"
        sql = sql & vbCrLf & " , (92,'POTENZA = EQUITALIA SUD S.p.A.', 'EQUITALIA SUD S.p.A.', 'POTENZA')"
        sql = sql & vbCrLf & " , (93,'RAVENNA = EQUITALIA CENTRO S.p.A.', 'EQUITALIA CENTRO S.p.A.', 'RAVENNA')"
        sql = sql & vbCrLf & " , (94,'REGGIO CALABRIA = EQUITALIA SUD S.p.A.', 'EQUITALIA SUD S.p.A.', 'REGGIO CALABRIA')"
        sql = sql & vbCrLf & " , (95,'REGGIO EMILIA = EQUITALIA CENTRO S.p.A.', 'EQUITALIA CENTRO S.p.A.', 'REGGIO EMILIA')"
        sql = sql & vbCrLf & " , (96,'RIETI = EQUITALIA SUD S.p.A.', 'EQUITALIA SUD S.p.A.', 'RIETI')"
        sql = sql & vbCrLf & " , (97,'ROMA = EQUITALIA SUD S.p.A.', 'EQUITALIA SUD S.p.A.', 'ROMA')"
        sql = sql & vbCrLf & " , (99,'ROVIGO = EQUITALIA NORD S.p.A.', 'EQUITALIA NORD S.p.A.', 'ROVIGO')"
        sql = sql & vbCrLf & " , (100,'SALERNO = EQUITALIA SUD S.p.A.', 'EQUITALIA SUD S.p.A.', 'SALERNO')"
        sql = sql & vbCrLf & " , (102,'SASSARI = EQUITALIA CENTRO S.p.A.', 'EQUITALIA CENTRO S.p.A.', 'SASSARI')"
        sql = sql & vbCrLf & " , (103,'SAVONA = EQUITALIA NORD S.p.A.', 'EQUITALIA NORD S.p.A.', 'SAVONA')"
        sql = sql & vbCrLf & " , (104,'SIENA = EQUITALIA CENTRO S.p.A.', 'EQUITALIA CENTRO S.p.A.', 'SIENA')"
        sql = sql & vbCrLf & " , (105,'SONDRIO = EQUITALIA NORD S.p.A.', 'EQUITALIA NORD S.p.A.', 'SONDRIO')"
        sql = sql & vbCrLf & " , (106,'TARANTO = EQUITALIA SUD S.p.A.', 'EQUITALIA SUD S.p.A.', 'TARANTO')"
        sql = sql & vbCrLf & " , (108,'TERAMO = EQUITALIA CENTRO S.p.A.', 'EQUITALIA CENTRO S.p.A.', 'TERAMO')"
        sql = sql & vbCrLf & " , (109,'TERNI = EQUITALIA CENTRO S.p.A.', 'EQUITALIA CENTRO S.p.A.', 'TERNI')"
        sql = sql & vbCrLf & " , (110,'TORINO = EQUITALIA NORD S.p.A.', 'EQUITALIA NORD S.p.A.', 'TORINO')"
        sql = sql & vbCrLf & " , (112,'TRENTO = EQUITALIA NORD S.p.A.', 'EQUITALIA NORD S.p.A.', 'TRENTO')"
        sql = sql & vbCrLf & " , (113,'TREVISO = EQUITALIA NORD S.p.A.', 'EQUITALIA NORD S.p.A.', 'TREVISO')"
        sql = sql & vbCrLf & " , (114,'TRIESTE = EQUITALIA NORD S.p.A.', 'EQUITALIA NORD S.p.A.', 'TRIESTE')"
        sql = sql & vbCrLf & " , (115,'UDINE = EQUITALIA NORD S.p.A.', 'EQUITALIA NORD S.p.A.', 'UDINE')"
        sql = sql & vbCrLf & " , (117,'VARESE = EQUITALIA NORD S.p.A.', 'EQUITALIA NORD S.p.A.', 'VARESE')"
        sql = sql & vbCrLf & " , (119,'VENEZIA = EQUITALIA NORD S.p.A.', 'EQUITALIA NORD S.p.A.', 'VENEZIA')"
        sql = sql & vbCrLf & " , (121,'VERCELLI = EQUITALIA NORD S.p.A.', 'EQUITALIA NORD S.p.A.', 'VERCELLI')"
        sql = sql & vbCrLf & " , (122,'VERONA = EQUITALIA NORD S.p.A.', 'EQUITALIA NORD S.p.A.', 'VERONA')"
        sql = sql & vbCrLf & " , (124,'VICENZA = EQUITALIA NORD S.p.A.', 'EQUITALIA NORD S.p.A.', 'VICENZA')"
        sql = sql & vbCrLf & " , (132,'BIELLA = EQUITALIA NORD S.p.A.', 'EQUITALIA NORD S.p.A.', 'BIELLA')"
        sql = sql & vbCrLf & " , (133,'CROTONE = EQUITALIA SUD S.p.A.', 'EQUITALIA SUD S.p.A.', 'CROTONE')"
        sql = sql & vbCrLf & " , (134,'LECCO = EQUITALIA NORD S.p.A.', 'EQUITALIA NORD S.p.A.', 'LECCO')"
        sql = sql & vbCrLf & " , (135,'LODI = EQUITALIA NORD S.p.A.', 'EQUITALIA NORD S.p.A.', 'LODI')"
        sql = sql & vbCrLf & " , (136,'PRATO = EQUITALIA CENTRO S.p.A.', 'EQUITALIA CENTRO S.p.A.', 'PRATO')"
        sql = sql & vbCrLf & " , (137,'RIMINI = EQUITALIA CENTRO S.p.A.', 'EQUITALIA CENTRO S.p.A.', 'RIMINI')"
        sql = sql & vbCrLf & " , (138,'VERBANO-CUSIO-OSSOLA = EQUITALIA NORD S.p.A.', 'EQUITALIA NORD S.p.A.', 'VERBANO-CUSIO-OSSOLA')"
        sql = sql & vbCrLf & " , (139,'VIBO VALENTIA = EQUITALIA SUD S.p.A.', 'EQUITALIA SUD S.p.A.', 'VIBO VALENTIA')"
        ' A separate block of codes, 291 to 299, starts here and shares one Ente value across all
        ' nine rows. Codes in this range sit well above the 1 to 139 run used for the earlier
        ' rows.
        sql = sql & vbCrLf & " , (291,'AGRIGENTO = RISCOSSIONE SICILIA S.p.A.', 'RISCOSSIONE SICILIA S.p.A.', 'AGRIGENTO')"
        sql = sql & vbCrLf & " , (292,'CALTANISSETTA = RISCOSSIONE SICILIA S.p.A.', 'RISCOSSIONE SICILIA S.p.A.', 'CALTANISSETTA')"
        sql = sql & vbCrLf & " , (293,'CATANIA = RISCOSSIONE SICILIA S.p.A.', 'RISCOSSIONE SICILIA S.p.A.', 'CATANIA')"
        sql = sql & vbCrLf & " , (294,'ENNA = RISCOSSIONE SICILIA S.p.A.', 'RISCOSSIONE SICILIA S.p.A.', 'ENNA')"
        sql = sql & vbCrLf & " , (295,'MESSINA = RISCOSSIONE SICILIA S.p.A.', 'RISCOSSIONE SICILIA S.p.A.', 'MESSINA')"
        sql = sql & vbCrLf & " , (296,'PALERMO = RISCOSSIONE SICILIA S.p.A.', 'RISCOSSIONE SICILIA S.p.A.', 'PALERMO')"
        sql = sql & vbCrLf & " , (297,'RAGUSA = RISCOSSIONE SICILIA S.p.A.', 'RISCOSSIONE SICILIA S.p.A.', 'RAGUSA')"
        sql = sql & vbCrLf & " , (298,'SIRACUSA = RISCOSSIONE SICILIA S.p.A.', 'RISCOSSIONE SICILIA S.p.A.', 'SIRACUSA')"
        sql = sql & vbCrLf & " , (299,'TRAPANI = RISCOSSIONE SICILIA S.p.A.', 'RISCOSSIONE SICILIA S.p.A.', 'TRAPANI')"
        ' Code 125 comes after the 291 to 299 block, so the rows are not sorted by Codice. A
        ' multi-row VALUES list inserts all its tuples in one statement, so their order does not
        ' affect what the table ends up holding. In total the list has 103 tuples.
        sql = sql & vbCrLf & " , (125,'VITERBO = EQUITALIA SUD S.p.A.', 'EQUITALIA SUD S.p.A.', 'VITERBO')"

        ' All 103 rows go to the database as one statement. If any single row is rejected, for
        ' example because a key constraint sees a Codice already stored by an earlier run, the
        ' whole statement fails and no row from this call is inserted.
        cn.Execute(sql)
        ' The handler resumes here after a failed Execute, so this Exit Sub also ends the error
        ' path. Without it, execution would fall through into the errori block even after a
        ' successful insert.
        Exit Sub

' The handler only records the failed command. It does not report or re-raise the error, so
' callers cannot tell from this procedure whether the table was filled.
errori:
        ' The whole assembled INSERT is handed to SalvaInTxtComando so the exact text that failed
        ' can be inspected or run again later. This relies on sql still holding the statement, so
        ' nothing that changes sql may be placed between building it and this call.
        SalvaInTxtComando(sql)
        ' Resume Next continues with the statement after the one that raised the error. When
        ' Execute fails, that is the Exit Sub above, so the handler runs at most once per call and
        ' the procedure returns normally.
        Resume Next
    End Sub

End Module 'Fine modulo
