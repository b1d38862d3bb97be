' Fills the F24_EntiRiscossione table with a fixed list of collection agents, one row per
' province. CaricaEntiRiscossione builds a single multi-row INSERT in the shared sql string and
' sends it to the database once through cn. Each row pairs a numeric Codice with a display label,
' the agent name and the province name. The label is built as "province = agent". If a runtime
' error occurs, the handler passes the SQL text to SalvaInTxtComando and carries on, so the error
' is not raised to the caller.
Partial Module AgenziaDelleEntrateDati
    ''' <summary>
    ''' Takes no input and returns nothing. Every value it writes is hard-coded below, so any change
    ''' to the list means editing these string lines.
    ''' </summary>
    Public Sub CaricaEntiRiscossione()
        ' From here on, a runtime error in the body jumps to the errore label instead of
        ' propagating, so callers cannot tell from an exception whether the rows were stored.
        On Error GoTo errore

        ' A plain assignment, not +=, throws away whatever the shared sql variable held from
        ' earlier work. Neither sql nor cn is declared in this Sub, so both keep their state after
        ' the call ends.
        sql = "INSERT INTO F24_EntiRiscossione ("
        ' Every value tuple below must give its four values in this column order: Codice as a
        ' number, then the label, the agent and the province as quoted strings.
        sql += vbCrLf & " Codice"
        sql += vbCrLf & " , EnteRiscossione"
        sql += vbCrLf & " , Ente"
        sql += vbCrLf & " , Prov "
        ' All rows go into one VALUES list, so the database is called only once. This needs an
        ' engine that accepts several parenthesised rows after a single VALUES keyword.
        sql += vbCrLf & ") VALUES "
        'Equitalia
        sql += vbCrLf & "  (1,'ALESSANDRIA = EQUITALIA NORD S.p.A.', 'EQUITALIA NORD S.p.A.', 'ALESSANDRIA')"
        ' Each row after the first starts with a comma, and the first row (Codice 1) has none. A
        ' row inserted at the top must move that comma accordingly. The label must stay "Prov =
        ' Ente"; for example, Codice 3 pairs 'ANCONA' and 'EQUITALIA CENTRO S.p.A.' into 'ANCONA =
        ' EQUITALIA CENTRO S.p.A.'.
        sql += vbCrLf & " , (3,'ANCONA = EQUITALIA CENTRO S.p.A.', 'EQUITALIA CENTRO S.p.A.', 'ANCONA')"
        sql += vbCrLf & " , (5,'AOSTA = EQUITALIA NORD S.p.A.', 'EQUITALIA NORD S.p.A.', 'AOSTA')"
        sql += vbCrLf & " , (7,'AREZZO = EQUITALIA CENTRO S.p.A.', 'EQUITALIA CENTRO S.p.A.', 'AREZZO')"
        sql += vbCrLf & " , (8,'ASCOLI PICENO = EQUITALIA CENTRO S.p.A.', 'EQUITALIA CENTRO S.p.A.', 'ASCOLI PICENO')"
        sql += vbCrLf & " , (10,'ASTI = EQUITALIA NORD S.p.A.', 'EQUITALIA NORD S.p.A.', 'ASTI')"
        sql += vbCrLf & " , (12,'AVELLINO = EQUITALIA SUD S.p.A.', 'EQUITALIA SUD S.p.A.', 'AVELLINO')"
        sql += vbCrLf & " , (14,'BARI = EQUITALIA SUD S.p.A.', 'EQUITALIA SUD S.p.A.', 'BARI')"
        sql += vbCrLf & " , (16,'BELLUNO = EQUITALIA NORD S.p.A.', 'EQUITALIA NORD S.p.A.', 'BELLUNO')"
        sql += vbCrLf & " , (17,'BENEVENTO = EQUITALIA SUD S.p.A.', 'EQUITALIA SUD S.p.A.', 'BENEVENTO')"
        sql += vbCrLf & " , (19,'BERGAMO = EQUITALIA NORD S.p.A.', 'EQUITALIA NORD S.p.A.', 'BERGAMO')"
        sql += vbCrLf & " , (20,'BOLOGNA = EQUITALIA CENTRO S.p.A.', 'EQUITALIA CENTRO S.p.A.', 'BOLOGNA')"
        sql += vbCrLf & " , (21,'BOLZANO = EQUITALIA NORD S.p.A.', 'EQUITALIA NORD S.p.A.', 'BOLZANO')"
        sql += vbCrLf & " , (22,'BRESCIA = EQUITALIA NORD S.p.A.', 'EQUITALIA NORD S.p.A.', 'BRESCIA')"
        sql += vbCrLf & " , (24,'BRINDISI = EQUITALIA SUD S.p.A.', 'EQUITALIA SUD S.p.A.', 'BRINDISI')"
        sql += vbCrLf & " , (25,'CAGLIARI = EQUITALIA CENTRO S.p.A.', 'EQUITALIA CENTRO S.p.A.', 'CAGLIARI')"
        sql += vbCrLf & " , (27,'CAMPOBASSO = EQUITALIA SUD S.p.A.', 'EQUITALIA SUD S.p.A.', 'CAMPOBASSO')"
        sql += vbCrLf & " , (28,'CASERTA = EQUITALIA SUD S.p.A.', 'EQUITALIA SUD S.p.A.', 'CASERTA')"
        sql += vbCrLf & " , (30,'CATANZARO = EQUITALIA SUD S.p.A.', 'EQUITALIA SUD S.p.A.', 'CATANZARO')"
        sql += vbCrLf & " , (32,'CHIETI = EQUITALIA CENTRO S.p.A.', 'EQUITALIA CENTRO S.p.A.', 'CHIETI')"
        sql += vbCrLf & " , (33,'COMO = EQUITALIA NORD S.p.A.', 'EQUITALIA NORD S.p.A.', 'COMO')"
        sql += vbCrLf & " , (34,'COSENZA = EQUITALIA SUD S.p.A.', 'EQUITALIA SUD S.p.A.', 'COSENZA')"
        sql += vbCrLf & " , (35,'CREMONA = EQUITALIA NORD S.p.A.', 'EQUITALIA NORD S.p.A.', 'CREMONA')"
        sql += vbCrLf & " , (37,'CUNEO = EQUITALIA NORD S.p.A.', 'EQUITALIA NORD S.p.A.', 'CUNEO')"
        sql += vbCrLf & " , (39,'FERRARA = EQUITALIA CENTRO S.p.A.', 'EQUITALIA CENTRO S.p.A.', 'FERRARA')"
        sql += vbCrLf & " , (41,'FIRENZE = EQUITALIA CENTRO S.p.A.', 'EQUITALIA CENTRO S.p.A.', 'FIRENZE')"
        sql += vbCrLf & " , (43,'FOGGIA = EQUITALIA SUD S.p.A.', 'EQUITALIA SUD S.p.A.', 'FOGGIA')"
        ' A backtick stands where a plain apostrophe would be in this name and in L`AQUILA. A real
        ' apostrophe would close the SQL string literal early unless it were doubled, and that
        ' would break the whole statement.
        sql += vbCrLf & " , (45,'FORLI`-CESENA = EQUITALIA CENTRO S.p.A.', 'EQUITALIA CENTRO S.p.A.', 'FORLI`-CESENA')"
        sql += vbCrLf & " , (47,'FROSINONE = EQUITALIA SUD S.p.A.', 'EQUITALIA SUD S.p.A.', 'FROSINONE')"
        sql += vbCrLf & " , (48,'GENOVA = EQUITALIA NORD S.p.A.', 'EQUITALIA NORD S.p.A.', 'GENOVA')"
        sql += vbCrLf & " , (50,'GORIZIA = EQUITALIA NORD S.p.A.', 'EQUITALIA NORD S.p.A.', 'GORIZIA')"
        sql += vbCrLf & " , (51,'GROSSETO = EQUITALIA CENTRO S.p.A.', 'EQUITALIA CENTRO S.p.A.', 'GROSSETO')"
        sql += vbCrLf & " , (52,'IMPERIA = EQUITALIA NORD S.p.A.', 'EQUITALIA NORD S.p.A.', 'IMPERIA')"
        sql += vbCrLf & " , (53,'ISERNIA = EQUITALIA SUD S.p.A.', 'EQUITALIA SUD S.p.A.', 'ISERNIA')"
        sql += vbCrLf & " , (54,'L`AQUILA = EQUITALIA CENTRO S.p.A.', 'EQUITALIA CENTRO S.p.A.', 'L`AQUILA')"
        sql += vbCrLf & " , (56,'LA SPEZIA = EQUITALIA NORD S.p.A.', 'EQUITALIA NORD S.p.A.', 'LA SPEZIA')"
        sql += vbCrLf & " , (57,'LATINA = EQUITALIA SUD S.p.A.', 'EQUITALIA SUD S.p.A.', 'LATINA')"
        sql += vbCrLf & " , (59,'LECCE = EQUITALIA SUD S.p.A.', 'EQUITALIA SUD S.p.A.', 'LECCE')"
        sql += vbCrLf & " , (61,'LIVORNO = EQUITALIA CENTRO S.p.A.', 'EQUITALIA CENTRO S.p.A.', 'LIVORNO')"
        sql += vbCrLf & " , (62,'LUCCA = EQUITALIA CENTRO S.p.A.', 'EQUITALIA CENTRO S.p.A.', 'LUCCA')"
        sql += vbCrLf & " , (63,'MACERATA = EQUITALIA CENTRO S.p.A.', 'EQUITALIA CENTRO S.p.A.', 'MACERATA')"
        sql += vbCrLf & " , (64,'MANTOVA = EQUITALIA NORD S.p.A.', 'EQUITALIA NORD S.p.A.', 'MANTOVA')"
        sql += vbCrLf & " , (66,'MASSA CARRARA = EQUITALIA CENTRO S.p.A.', 'EQUITALIA CENTRO S.p.A.', 'MASSA CARRARA')"
        sql += vbCrLf & " , (67,'MATERA = EQUITALIA SUD S.p.A.', 'EQUITALIA SUD S.p.A.', 'MATERA')"
        sql += vbCrLf & " , (68,'MILANO = EQUITALIA NORD S.p.A.', 'EQUITALIA NORD S.p.A.', 'MILANO')"
        sql += vbCrLf & " , (70,'MODENA = EQUITALIA CENTRO S.p.A.', 'EQUITALIA CENTRO S.p.A.', 'MODENA')"
        sql += vbCrLf & " , (71,'NAPOLI = EQUITALIA SUD S.p.A.', 'EQUITALIA SUD S.p.A.', 'NAPOLI')"
        sql += vbCrLf & " , (73,'NOVARA = EQUITALIA NORD S.p.A.', 'EQUITALIA NORD S.p.A.', 'NOVARA')"
        sql += vbCrLf & " , (74,'NUORO = EQUITALIA CENTRO S.p.A.', 'EQUITALIA CENTRO S.p.A.', 'NUORO')"
        sql += vbCrLf & " , (75,'ORISTANO = EQUITALIA CENTRO S.p.A.', 'EQUITALIA CENTRO S.p.A.', 'ORISTANO')"
        sql += vbCrLf & " , (77,'PADOVA = EQUITALIA NORD S.p.A.', 'EQUITALIA NORD S.p.A.', 'PADOVA')"
        sql += vbCrLf & " , (78,'PARMA = EQUITALIA CENTRO S.p.A.', 'EQUITALIA CENTRO S.p.A.', 'PARMA')"
        sql += vbCrLf & " , (79,'PAVIA = EQUITALIA NORD S.p.A.', 'EQUITALIA NORD S.p.A.', 'PAVIA')"
        sql += vbCrLf & " , (80,'PERUGIA = EQUITALIA CENTRO S.p.A.', 'EQUITALIA CENTRO S.p.A.', 'PERUGIA')"
        sql += vbCrLf & " , (82,'PESARO E URBINO = EQUITALIA CENTRO S.p.A.', 'EQUITALIA CENTRO S.p.A.', 'PESARO E URBINO')"
        sql += vbCrLf & " , (83,'PESCARA = EQUITALIA CENTRO S.p.A.', 'EQUITALIA CENTRO S.p.A.', 'PESCARA')"
        sql += vbCrLf & " , (85,'PIACENZA = EQUITALIA CENTRO S.p.A.', 'EQUITALIA CENTRO S.p.A.', 'PIACENZA')"
        sql += vbCrLf & " , (87,'PISA = EQUITALIA CENTRO S.p.A.', 'EQUITALIA CENTRO S.p.A.', 'PISA')"
        sql += vbCrLf & " , (89,'PISTOIA = EQUITALIA CENTRO S.p.A.', 'EQUITALIA CENTRO S.p.A.', 'PISTOIA')"
        sql += vbCrLf & " , (91,'PORDENONE = EQUITALIA NORD S.p.A.', 'EQUITALIA NORD S.p.A.', 'PORDENONE')"
        sql += vbCrLf & " , (92,'POTENZA = EQUITALIA SUD S.p.A.', 'EQUITALIA SUD S.p.A.', 'POTENZA')"
        sql += vbCrLf & " , (93,'RAVENNA = EQUITALIA CENTRO S.p.A.', 'EQUITALIA CENTRO S.p.A.', 'RAVENNA')"
        sql += vbCrLf & " , (94,'REGGIO CALABRIA = EQUITALIA SUD S.p.A.', 'EQUITALIA SUD S.p.A.', 'REGGIO CALABRIA')"
        sql += vbCrLf & " , (95,'REGGIO EMILIA = EQUITALIA CENTRO S.p.A.', 'EQUITALIA CENTRO S.p.A.', 'REGGIO EMILIA')"
        sql += vbCrLf & " , (96,'RIETI = EQUITALIA SUD S.p.A.', 'EQUITALIA SUD S.p.A.', 'RIETI')"
        sql += vbCrLf & " , (97,'ROMA = EQUITALIA SUD S.p.A.', 'EQUITALIA SUD S.p.A.', 'ROMA')"
        sql += vbCrLf & " , (99,'ROVIGO = EQUITALIA NORD S.p.A.', 'EQUITALIA NORD S.p.A.', 'ROVIGO')"
        sql += vbCrLf & " , (100,'SALERNO = EQUITALIA SUD S.p.A.', 'EQUITALIA SUD S.p.A.', 'SALERNO')"
        sql += vbCrLf & " , (102,'SASSARI = EQUITALIA CENTRO S.p.A.', 'EQUITALIA CENTRO S.p.A.', 'SASSARI')"
        sql += vbCrLf & " , (103,'SAVONA = EQUITALIA NORD S.p.A.', 'EQUITALIA NORD S.p.A.', 'SAVONA')"
        sql += vbCrLf & " , (104,'SIENA = EQUITALIA CENTRO S.p.A.', 'EQUITALIA CENTRO S.p.A.', 'SIENA')"
        sql += vbCrLf & " , (105,'SONDRIO = EQUITALIA NORD S.p.A.', 'EQUITALIA NORD S.p.A.', 'SONDRIO')"
        sql += vbCrLf & " , (106,'TARANTO = EQUITALIA SUD S.p.A.', 'EQUITALIA SUD S.p.A.', 'TARANTO')"
        sql += vbCrLf & " , (108,'TERAMO = EQUITALIA CENTRO S.p.A.', 'EQUITALIA CENTRO S.p.A.', 'TERAMO')"
        sql += vbCrLf & " , (109,'TERNI = EQUITALIA CENTRO S.p.A.', 'EQUITALIA CENTRO S.p.A.', 'TERNI')"
        sql += vbCrLf & " , (110,'TORINO = EQUITALIA NORD S.p.A.', 'EQUITALIA NORD S.p.A.', 'TORINO')"
        sql += vbCrLf & " , (112,'TRENTO = EQUITALIA NORD S.p.A.', 'EQUITALIA NORD S.p.A.', 'TRENTO')"
        sql += vbCrLf & " , (113,'TREVISO = EQUITALIA NORD S.p.A.', 'EQUITALIA NORD S.p.A.', 'TREVISO')"
        sql += vbCrLf & " , (114,'TRIESTE = EQUITALIA NORD S.p.A.', 'EQUITALIA NORD S.p.A.', 'TRIESTE')"
        sql += vbCrLf & " , (115,'UDINE = EQUITALIA NORD S.p.A.', 'EQUITALIA NORD S.p.A.', 'UDINE')"
        sql += vbCrLf & " , (117,'VARESE = EQUITALIA NORD S.p.A.', 'EQUITALIA NORD S.p.A.', 'VARESE')"
        sql += vbCrLf & " , (119,'VENEZIA = EQUITALIA NORD S.p.A.', 'EQUITALIA NORD S.p.A.', 'VENEZIA')"
        sql += vbCrLf & " , (121,'VERCELLI = EQUITALIA NORD S.p.A.', 'EQUITALIA NORD S.p.A.', 'VERCELLI')"
        sql += vbCrLf & " , (122,'VERONA = EQUITALIA NORD S.p.A.', 'EQUITALIA NORD S.p.A.', 'VERONA')"
        sql += vbCrLf & " , (124,'VICENZA = EQUITALIA NORD S.p.A.', 'EQUITALIA NORD S.p.A.', 'VICENZA')"
        ' Codice values are written by hand and have gaps; 2, 4 and 6, for example, never appear.
        ' The alphabetical run stops at 124, and 132 to 139 follow as a separate alphabetical run,
        ' so a new row's code cannot be inferred from its position.
        sql += vbCrLf & " , (132,'BIELLA = EQUITALIA NORD S.p.A.', 'EQUITALIA NORD S.p.A.', 'BIELLA')"
        sql += vbCrLf & " , (133,'CROTONE = EQUITALIA SUD S.p.A.', 'EQUITALIA SUD S.p.A.', 'CROTONE')"
        sql += vbCrLf & " , (134,'LECCO = EQUITALIA NORD S.p.A.', 'EQUITALIA NORD S.p.A.', 'LECCO')"
        sql += vbCrLf & " , (135,'LODI = EQUITALIA NORD S.p.A.', 'EQUITALIA NORD S.p.A.', 'LODI')"
        sql += vbCrLf & " , (136,'PRATO = EQUITALIA CENTRO S.p.A.', 'EQUITALIA CENTRO S.p.A.', 'PRATO')"
        sql += vbCrLf & " , (137,'RIMINI = EQUITALIA CENTRO S.p.A.', 'EQUITALIA CENTRO S.p.A.', 'RIMINI')"
        sql += vbCrLf & " , (138,'VERBANO-CUSIO-OSSOLA = EQUITALIA NORD S.p.A.', 'EQUITALIA NORD S.p.A.', 'VERBANO-CUSIO-OSSOLA')"
        sql += vbCrLf & " , (139,'VIBO VALENTIA = EQUITALIA SUD S.p.A.', 'EQUITALIA SUD S.p.A.', 'VIBO VALENTIA')"
        'Sicilia
        sql += vbCrLf & " , (291,'AGRIGENTO = RISCOSSIONE SICILIA S.p.A.', 'RISCOSSIONE SICILIA S.p.A.', 'AGRIGENTO')"
        sql += vbCrLf & " , (292,'CALTANISSETTA = RISCOSSIONE SICILIA S.p.A.', 'RISCOSSIONE SICILIA S.p.A.', 'CALTANISSETTA')"
        sql += vbCrLf & " , (293,'CATANIA = RISCOSSIONE SICILIA S.p.A.', 'RISCOSSIONE SICILIA S.p.A.', 'CATANIA')"
        sql += vbCrLf & " , (294,'ENNA = RISCOSSIONE SICILIA S.p.A.', 'RISCOSSIONE SICILIA S.p.A.', 'ENNA')"
        sql += vbCrLf & " , (295,'MESSINA = RISCOSSIONE SICILIA S.p.A.', 'RISCOSSIONE SICILIA S.p.A.', 'MESSINA')"
        sql += vbCrLf & " , (296,'PALERMO = RISCOSSIONE SICILIA S.p.A.', 'RISCOSSIONE SICILIA S.p.A.', 'PALERMO')"
        sql += vbCrLf & " , (297,'RAGUSA = RISCOSSIONE SICILIA S.p.A.', 'RISCOSSIONE SICILIA S.p.A.', 'RAGUSA')"
        sql += vbCrLf & " , (298,'SIRACUSA = RISCOSSIONE SICILIA S.p.A.', 'RISCOSSIONE SICILIA S.p.A.', 'SIRACUSA')"
        ' The Sicilian rows use codes 291 to 299 and name a different agent in both Ente and the
        ' label. The Viterbo row with code 125 comes after them, so rows are not in Codice order.
        ' A single INSERT does not depend on row order.
        sql += vbCrLf & " , (299,'TRAPANI = RISCOSSIONE SICILIA S.p.A.', 'RISCOSSIONE SICILIA S.p.A.', 'TRAPANI')"
        'Viterbo
        sql += vbCrLf & " , (125,'VITERBO = EQUITALIA SUD S.p.A.', 'EQUITALIA SUD S.p.A.', 'VITERBO')"

        ' The whole list runs as one statement. If the database rejects any row, for instance a
        ' repeated Codice under a unique constraint, the statement fails as a whole and control
        ' passes to errore. No delete precedes the insert, so a second call on a filled table
        ' either adds the rows again or fails.
        cn.Execute(sql)
' This label is reached both after a successful Execute and after Resume Next returns from a
' failed one. Exit Sub keeps execution from falling through into the handler below.
exit_sub:
        Exit Sub
errore:
        ' The handler receives the complete statement text, including every row. Resume Next then
        ' continues at the statement after the one that failed; for a failed Execute that is the
        ' Exit Sub, so the routine ends without reporting anything further.
        SalvaInTxtComando(sql)
        Resume Next
    End Sub

End Module
