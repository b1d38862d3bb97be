' Seeds two lookup tables used by the F24 data: F24_Regioni gets regions with a numeric IdReg, and
' F24_Province gets provinces keyed by their two-letter code. Each routine builds a single
' multi-row INSERT in the string sql and runs it with one cn.Execute call, so the rows go to the
' database as one statement. If that fails, the statement text is handed to SalvaInTxtComando and
' the routine returns without raising anything to its caller. Neither routine checks for existing
' rows, so calling one twice sends the same rows again and whatever keys the table enforces decide
' the result.
Partial Module AgenziaDelleEntrateDati

    Public Sub CaricaTabellaRegioni()
        ' Any runtime error, including one from cn.Execute, jumps to Errore below instead of
        ' propagating to the caller.
        On Error GoTo Errore
        sql = "INSERT INTO F24_Regioni ("
        ' The vbCrLf and vbTab pieces are only whitespace to the SQL parser; they lay the text out
        ' line by line for reading when SalvaInTxtComando receives it.
        sql = sql & vbCrLf & "  Regione" & vbTab
        sql = sql & vbCrLf & ", IdReg "
        sql = sql & vbCrLf & ") VALUES "

        ' Only this first tuple has no leading comma, and each later row starts with ", ". A row
        ' added above it must take the comma, and this row must then gain one, or the VALUES list
        ' stops parsing.
        sql = sql & vbCrLf & " ('ABRUZZO',  1)"
        sql = sql & vbCrLf & ", ('BASILICATA',  2)"
        ' Bolzano (3) and Trento (18) are separate rows. IdReg follows the alphabetical order of
        ' the names, so ABRUZZO is 1 and VENETO is 21, giving 21 rows in all.
        sql = sql & vbCrLf & ", ('BOLZANO',  3)"
        sql = sql & vbCrLf & ", ('CALABRIA',  4)"
        sql = sql & vbCrLf & ", ('CAMPANIA',  5)"
        sql = sql & vbCrLf & ", ('EMILIA ROMAGNA',  6)"
        sql = sql & vbCrLf & ", ('FRIULI VENEZIA GIULIA',  7)"
        sql = sql & vbCrLf & ", ('LAZIO',  8)"
        sql = sql & vbCrLf & ", ('LIGURIA',  9)"
        sql = sql & vbCrLf & ", ('LOMBARDIA',  10)"
        sql = sql & vbCrLf & ", ('MARCHE',  11)"
        sql = sql & vbCrLf & ", ('MOLISE',  12)"
        sql = sql & vbCrLf & ", ('PIEMONTE',  13)"
        sql = sql & vbCrLf & ", ('PUGLIA',  14)"
        sql = sql & vbCrLf & ", ('SARDEGNA',  15)"
        sql = sql & vbCrLf & ", ('SICILIA',  16)"
        sql = sql & vbCrLf & ", ('TOSCANA',  17)"
        sql = sql & vbCrLf & ", ('TRENTO',  18)"
        sql = sql & vbCrLf & ", ('UMBRIA',  19)"
        ' The backtick stands where an apostrophe would be. A plain ' would close the quoted
        ' literal early and break the whole statement.
        sql = sql & vbCrLf & ", ('VALLE D`AOSTA',  20)"
        sql = sql & vbCrLf & ", ('VENETO',  21)"
        ' The whole statement is sent at once, so a syntax slip in any one tuple stops every
        ' region from going in.
        cn.Execute(sql)
        Exit Sub
Errore:
        ' The full SQL text, not the error, is what gets passed on. That is the only trace of the
        ' failure this routine leaves.
        SalvaInTxtComando(sql)
        ' Resume Next continues after the failing statement. For a failure in cn.Execute that is
        ' Exit Sub, so the routine returns normally.
        Resume Next
    End Sub

    Public Sub CaricaTabellaProvince()

        ' Same pattern as CaricaTabellaRegioni: build one INSERT, execute it once, and on error
        ' pass the text to SalvaInTxtComando.
        On Error GoTo Errore
        sql = "INSERT INTO F24_Province ("
        sql = sql & vbCrLf & " Prov " & vbTab
        sql = sql & vbCrLf & ", Città "
        sql = sql & vbCrLf & ") VALUES "

        ' Rows are (Prov, Città) pairs sorted by code, from AG to VV, 111 in total. Each code
        ' appears once, so a new province goes at its alphabetical place with a leading comma.
        sql = sql & vbCrLf & " ('AG','AGRIGENTO')"
        sql = sql & vbCrLf & ", ('AL','ALESSANDRIA')"
        sql = sql & vbCrLf & ", ('AN','ANCONA')"
        sql = sql & vbCrLf & ", ('AO','AOSTA')"
        sql = sql & vbCrLf & ", ('AP','ASCOLI PICENO')"
        ' As with VALLE D`AOSTA, the backtick keeps the single-quoted literal intact.
        sql = sql & vbCrLf & ", ('AQ','L`AQUILA')"
        sql = sql & vbCrLf & ", ('AR','AREZZO')"
        sql = sql & vbCrLf & ", ('AT','ASTI')"
        sql = sql & vbCrLf & ", ('AV','AVELLINO')"
        sql = sql & vbCrLf & ", ('BA','BARI')"
        sql = sql & vbCrLf & ", ('BG','BERGAMO')"
        sql = sql & vbCrLf & ", ('BI','BIELLA')"
        sql = sql & vbCrLf & ", ('BL','BELLUNO')"
        sql = sql & vbCrLf & ", ('BN','BENEVENTO')"
        sql = sql & vbCrLf & ", ('BO','BOLOGNA')"
        sql = sql & vbCrLf & ", ('BR','BRINDISI')"
        sql = sql & vbCrLf & ", ('BS','BRESCIA')"
        sql = sql & vbCrLf & ", ('BT','BARLETTA-ANDRIA-TRANI')"
        sql = sql & vbCrLf & ", ('BZ','BOLZANO')"
        sql = sql & vbCrLf & ", ('CA','CAGLIARI')"
        sql = sql & vbCrLf & ", ('CB','CAMPOBASSO')"
        sql = sql & vbCrLf & ", ('CE','CASERTA')"
        sql = sql & vbCrLf & ", ('CH','CHIETI')"
        sql = sql & vbCrLf & ", ('CI','CARBONIA IGLESIAS')"
        sql = sql & vbCrLf & ", ('CL','CALTANISSETTA')"
        sql = sql & vbCrLf & ", ('CN','CUNEO')"
        sql = sql & vbCrLf & ", ('CO','COMO')"
        sql = sql & vbCrLf & ", ('CR','CREMONA')"
        sql = sql & vbCrLf & ", ('CS','COSENZA')"
        sql = sql & vbCrLf & ", ('CT','CATANIA')"
        sql = sql & vbCrLf & ", ('CZ','CATANZARO')"
        sql = sql & vbCrLf & ", ('EN','ENNA')"
        ' The accented Ì is sent inside the SQL text, so it is stored as the connection and column
        ' encoding allow.
        sql = sql & vbCrLf & ", ('FC','FORLÌ-CESENA')"
        sql = sql & vbCrLf & ", ('FE','FERRARA')"
        sql = sql & vbCrLf & ", ('FG','FOGGIA')"
        sql = sql & vbCrLf & ", ('FI','FIRENZE')"
        sql = sql & vbCrLf & ", ('FM','FERMO')"
        sql = sql & vbCrLf & ", ('FR','FROSINONE')"
        sql = sql & vbCrLf & ", ('GE','GENOVA')"
        sql = sql & vbCrLf & ", ('GO','GORIZIA')"
        sql = sql & vbCrLf & ", ('GR','GROSSETO')"
        sql = sql & vbCrLf & ", ('IM','IMPERIA')"
        sql = sql & vbCrLf & ", ('IS','ISERNIA')"
        sql = sql & vbCrLf & ", ('KR','CROTONE')"
        sql = sql & vbCrLf & ", ('LC','LECCO')"
        sql = sql & vbCrLf & ", ('LE','LECCE')"
        sql = sql & vbCrLf & ", ('LI','LIVORNO')"
        sql = sql & vbCrLf & ", ('LO','LODI')"
        sql = sql & vbCrLf & ", ('LT','LATINA')"
        sql = sql & vbCrLf & ", ('LU','LUCCA')"
        sql = sql & vbCrLf & ", ('MB','MONZA-BRIANZA')"
        sql = sql & vbCrLf & ", ('MC','MACERATA')"
        sql = sql & vbCrLf & ", ('ME','MESSINA')"
        sql = sql & vbCrLf & ", ('MI','MILANO')"
        sql = sql & vbCrLf & ", ('MN','MANTOVA')"
        sql = sql & vbCrLf & ", ('MO','MODENA')"
        sql = sql & vbCrLf & ", ('MS','MASSA CARRARA')"
        sql = sql & vbCrLf & ", ('MT','MATERA')"
        sql = sql & vbCrLf & ", ('NA','NAPOLI')"
        sql = sql & vbCrLf & ", ('NO','NOVARA')"
        sql = sql & vbCrLf & ", ('NU','NUORO')"
        sql = sql & vbCrLf & ", ('OG','OGLIASTRA')"
        sql = sql & vbCrLf & ", ('OR','ORISTANO')"
        sql = sql & vbCrLf & ", ('OT','OLBIA-TEMPIO')"
        sql = sql & vbCrLf & ", ('PA','PALERMO')"
        sql = sql & vbCrLf & ", ('PC','PIACENZA')"
        sql = sql & vbCrLf & ", ('PD','PADOVA')"
        sql = sql & vbCrLf & ", ('PE','PESCARA')"
        sql = sql & vbCrLf & ", ('PG','PERUGIA')"
        sql = sql & vbCrLf & ", ('PI','PISA')"
        sql = sql & vbCrLf & ", ('PN','PORDENONE')"
        sql = sql & vbCrLf & ", ('PO','PRATO')"
        sql = sql & vbCrLf & ", ('PR','PARMA')"
        sql = sql & vbCrLf & ", ('PT','PISTOIA')"
        sql = sql & vbCrLf & ", ('PU','PESARO-URBINO')"
        sql = sql & vbCrLf & ", ('PV','PAVIA')"
        sql = sql & vbCrLf & ", ('PZ','POTENZA')"
        sql = sql & vbCrLf & ", ('RA','RAVENNA')"
        sql = sql & vbCrLf & ", ('RC','REGGIO CALABRIA')"
        sql = sql & vbCrLf & ", ('RE','REGGIO EMILIA')"
        sql = sql & vbCrLf & ", ('RG','RAGUSA')"
        sql = sql & vbCrLf & ", ('RI','RIETI')"
        sql = sql & vbCrLf & ", ('RM','ROMA')"
        sql = sql & vbCrLf & ", ('RN','RIMINI')"
        sql = sql & vbCrLf & ", ('RO','ROVIGO')"
        sql = sql & vbCrLf & ", ('SA','SALERNO')"
        sql = sql & vbCrLf & ", ('SI','SIENA')"
        sql = sql & vbCrLf & ", ('SO','SONDRIO')"
        sql = sql & vbCrLf & ", ('SP','LA SPEZIA')"
        sql = sql & vbCrLf & ", ('SR','SIRACUSA')"
        sql = sql & vbCrLf & ", ('SS','SASSARI')"
        sql = sql & vbCrLf & ", ('SU','SUD SARDEGNA')"
        sql = sql & vbCrLf & ", ('SV','SAVONA')"
        sql = sql & vbCrLf & ", ('TA','TARANTO')"
        sql = sql & vbCrLf & ", ('TE','TERAMO')"
        sql = sql & vbCrLf & ", ('TN','TRENTO')"
        sql = sql & vbCrLf & ", ('TO','TORINO')"
        sql = sql & vbCrLf & ", ('TP','TRAPANI')"
        sql = sql & vbCrLf & ", ('TR','TERNI')"
        sql = sql & vbCrLf & ", ('TS','TRIESTE')"
        sql = sql & vbCrLf & ", ('TV','TREVISO')"
        sql = sql & vbCrLf & ", ('UD','UDINE')"
        sql = sql & vbCrLf & ", ('VA','VARESE')"
        sql = sql & vbCrLf & ", ('VB','VERBANIA')"
        sql = sql & vbCrLf & ", ('VC','VERCELLI')"
        sql = sql & vbCrLf & ", ('VE','VENEZIA')"
        sql = sql & vbCrLf & ", ('VI','VICENZA')"
        sql = sql & vbCrLf & ", ('VR','VERONA')"
        sql = sql & vbCrLf & ", ('VS','MEDIO CAMPIDANO')"
        sql = sql & vbCrLf & ", ('VT','VITERBO')"
        sql = sql & vbCrLf & ", ('VV','VIBO VALENTIA')"
        ' One Execute for all 111 rows. A failure here jumps to Errore with sql still holding the
        ' complete statement.
        cn.Execute(sql)
        Exit Sub
Errore:
        SalvaInTxtComando(sql)
        ' Resume Next continues after the failed cn.Execute at Exit Sub, so a failed load is not
        ' reported to the caller except through SalvaInTxtComando.
        Resume Next
    End Sub

End Module
