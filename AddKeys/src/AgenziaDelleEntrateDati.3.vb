' Seeds two lookup tables for F24 data, regions and provinces, each with a single multi-row INSERT
' statement built in the shared sql string and run through the connection cn. Each sub assigns sql
' from scratch, so they can be called in either order and neither depends on the other's text. On
' any error the statement text is handed to SalvaInTxtComando and execution resumes after the
' failing line, so a failed Execute falls through to Exit Sub instead of raising to the caller.
Partial Module AgenziaDelleEntrateDati
   Public Sub CaricaTabellaRegioni()
      ' While this handler is active, an error while building or executing the statement jumps to
      ' Errore instead of reaching the caller.
      On Error GoTo Errore

      ' Starting with = rather than += discards whatever sql held before, such as a statement left
      ' from an earlier call. Each row goes on its own line via vbCrLf, so the text passed on
      ' error reads one row per line.
      sql = "INSERT INTO F24_Regioni ("
      sql += vbCrLf & "  Regione	"
      sql += vbCrLf & ", IdReg "
      sql += vbCrLf & ") VALUES "
      ' IdReg numbers the 21 regions 1 to 21 in alphabetical order of name, so LAZIO is 8 and
      ' VENETO is 21; Bolzano and Trento are separate entries.
      sql += vbCrLf & " ('ABRUZZO',  1)"
      sql += vbCrLf & ", ('BASILICATA',  2)"
      sql += vbCrLf & ", ('BOLZANO',  3)"
      sql += vbCrLf & ", ('CALABRIA',  4)"
      sql += vbCrLf & ", ('CAMPANIA',  5)"
      sql += vbCrLf & ", ('EMILIA ROMAGNA',  6)"
      sql += vbCrLf & ", ('FRIULI VENEZIA GIULIA',  7)"
      sql += vbCrLf & ", ('LAZIO',  8)"
      sql += vbCrLf & ", ('LIGURIA',  9)"
      sql += vbCrLf & ", ('LOMBARDIA',  10)"
      sql += vbCrLf & ", ('MARCHE',  11)"
      sql += vbCrLf & ", ('MOLISE',  12)"
      sql += vbCrLf & ", ('PIEMONTE',  13)"
      sql += vbCrLf & ", ('PUGLIA',  14)"
      sql += vbCrLf & ", ('SARDEGNA',  15)"
      sql += vbCrLf & ", ('SICILIA',  16)"
      sql += vbCrLf & ", ('TOSCANA',  17)"
      sql += vbCrLf & ", ('TRENTO',  18)"
      sql += vbCrLf & ", ('UMBRIA',  19)"
      ' A backtick is written where the name has an apostrophe, since a straight ' would end the
      ' single-quoted SQL literal early and break the statement.
      sql += vbCrLf & ", ('VALLE D`AOSTA',  20)"
      sql += vbCrLf & ", ('VENETO',  21)"

      ' All 21 rows are sent in one call, so on failure the handler runs once for the whole batch.
      ' Nothing deletes existing rows first, so what a repeat call does depends on the table's
      ' keys.
      cn.Execute(sql)

      Exit Sub
Errore:    ' in caso di errore
      ' SalvaInTxtComando receives the complete statement text. Resume Next then continues after
      ' the statement that raised the error, which for a failed Execute is Exit Sub.
      SalvaInTxtComando(sql)
      Resume Next
   End Sub

   Public Sub CaricaTabellaProvince()
      On Error GoTo Errore

      ' The province insert follows the same pattern as the regions: 111 rows keyed by the
      ' two-letter code in Prov, with the city name in Città.
      sql = "INSERT INTO F24_Province ("
      sql += vbCrLf & " Prov 	"
      sql += vbCrLf & ", Città "
      sql += vbCrLf & ") VALUES "
      sql += vbCrLf & " ('AG','AGRIGENTO')"
      sql += vbCrLf & ", ('AL','ALESSANDRIA')"
      sql += vbCrLf & ", ('AN','ANCONA')"
      sql += vbCrLf & ", ('AO','AOSTA')"
      sql += vbCrLf & ", ('AP','ASCOLI PICENO')"
      ' Here the backtick again takes the place of the apostrophe in the name, which keeps the
      ' single-quoted literal intact.
      sql += vbCrLf & ", ('AQ','L`AQUILA')"
      sql += vbCrLf & ", ('AR','AREZZO')"
      sql += vbCrLf & ", ('AT','ASTI')"
      sql += vbCrLf & ", ('AV','AVELLINO')"
      sql += vbCrLf & ", ('BA','BARI')"
      sql += vbCrLf & ", ('BG','BERGAMO')"
      sql += vbCrLf & ", ('BI','BIELLA')"
      sql += vbCrLf & ", ('BL','BELLUNO')"
      sql += vbCrLf & ", ('BN','BENEVENTO')"
      sql += vbCrLf & ", ('BO','BOLOGNA')"
      sql += vbCrLf & ", ('BR','BRINDISI')"
      sql += vbCrLf & ", ('BS','BRESCIA')"
      sql += vbCrLf & ", ('BT','BARLETTA-ANDRIA-TRANI')"
      sql += vbCrLf & ", ('BZ','BOLZANO')"
      sql += vbCrLf & ", ('CA','CAGLIARI')"
      sql += vbCrLf & ", ('CB','CAMPOBASSO')"
      sql += vbCrLf & ", ('CE','CASERTA')"
      sql += vbCrLf & ", ('CH','CHIETI')"
      sql += vbCrLf & ", ('CI','CARBONIA IGLESIAS')"
      sql += vbCrLf & ", ('CL','CALTANISSETTA')"
      sql += vbCrLf & ", ('CN','CUNEO')"
      sql += vbCrLf & ", ('CO','COMO')"
      sql += vbCrLf & ", ('CR','CREMONA')"
      sql += vbCrLf & ", ('CS','COSENZA')"
      sql += vbCrLf & ", ('CT','CATANIA')"
      sql += vbCrLf & ", ('CZ','CATANZARO')"
      sql += vbCrLf & ", ('EN','ENNA')"
      ' The accented letter in this value, like the accented column name Città, has to reach the
      ' database unchanged for the row to match the name as written.
      sql += vbCrLf & ", ('FC','FORLÌ-CESENA')"
      sql += vbCrLf & ", ('FE','FERRARA')"
      sql += vbCrLf & ", ('FG','FOGGIA')"
      sql += vbCrLf & ", ('FI','FIRENZE')"
      sql += vbCrLf & ", ('FM','FERMO')"
      sql += vbCrLf & ", ('FR','FROSINONE')"
      sql += vbCrLf & ", ('GE','GENOVA')"
      sql += vbCrLf & ", ('GO','GORIZIA')"
      sql += vbCrLf & ", ('GR','GROSSETO')"
      sql += vbCrLf & ", ('IM','IMPERIA')"
      sql += vbCrLf & ", ('IS','ISERNIA')"
      sql += vbCrLf & ", ('KR','CROTONE')"
      sql += vbCrLf & ", ('LC','LECCO')"
      sql += vbCrLf & ", ('LE','LECCE')"
      sql += vbCrLf & ", ('LI','LIVORNO')"
      sql += vbCrLf & ", ('LO','LODI')"
      sql += vbCrLf & ", ('LT','LATINA')"
      sql += vbCrLf & ", ('LU','LUCCA')"
      sql += vbCrLf & ", ('MB','MONZA-BRIANZA')"
      sql += vbCrLf & ", ('MC','MACERATA')"
      sql += vbCrLf & ", ('ME','MESSINA')"
      sql += vbCrLf & ", ('MI','MILANO')"
      sql += vbCrLf & ", ('MN','MANTOVA')"
      sql += vbCrLf & ", ('MO','MODENA')"
      sql += vbCrLf & ", ('MS','MASSA CARRARA')"
      sql += vbCrLf & ", ('MT','MATERA')"
      sql += vbCrLf & ", ('NA','NAPOLI')"
      sql += vbCrLf & ", ('NO','NOVARA')"
      sql += vbCrLf & ", ('NU','NUORO')"
      sql += vbCrLf & ", ('OG','OGLIASTRA')"
      sql += vbCrLf & ", ('OR','ORISTANO')"
      sql += vbCrLf & ", ('OT','OLBIA-TEMPIO')"
      sql += vbCrLf & ", ('PA','PALERMO')"
      sql += vbCrLf & ", ('PC','PIACENZA')"
      sql += vbCrLf & ", ('PD','PADOVA')"
      sql += vbCrLf & ", ('PE','PESCARA')"
      sql += vbCrLf & ", ('PG','PERUGIA')"
      sql += vbCrLf & ", ('PI','PISA')"
      sql += vbCrLf & ", ('PN','PORDENONE')"
      sql += vbCrLf & ", ('PO','PRATO')"
      sql += vbCrLf & ", ('PR','PARMA')"
      sql += vbCrLf & ", ('PT','PISTOIA')"
      sql += vbCrLf & ", ('PU','PESARO-URBINO')"
      sql += vbCrLf & ", ('PV','PAVIA')"
      sql += vbCrLf & ", ('PZ','POTENZA')"
      sql += vbCrLf & ", ('RA','RAVENNA')"
      sql += vbCrLf & ", ('RC','REGGIO CALABRIA')"
      sql += vbCrLf & ", ('RE','REGGIO EMILIA')"
      sql += vbCrLf & ", ('RG','RAGUSA')"
      sql += vbCrLf & ", ('RI','RIETI')"
      sql += vbCrLf & ", ('RM','ROMA')"
      sql += vbCrLf & ", ('RN','RIMINI')"
      sql += vbCrLf & ", ('RO','ROVIGO')"
      sql += vbCrLf & ", ('SA','SALERNO')"
      sql += vbCrLf & ", ('SI','SIENA')"
      sql += vbCrLf & ", ('SO','SONDRIO')"
      sql += vbCrLf & ", ('SP','LA SPEZIA')"
      sql += vbCrLf & ", ('SR','SIRACUSA')"
      sql += vbCrLf & ", ('SS','SASSARI')"
      sql += vbCrLf & ", ('SU','SUD SARDEGNA')"
      sql += vbCrLf & ", ('SV','SAVONA')"
      sql += vbCrLf & ", ('TA','TARANTO')"
      sql += vbCrLf & ", ('TE','TERAMO')"
      sql += vbCrLf & ", ('TN','TRENTO')"
      sql += vbCrLf & ", ('TO','TORINO')"
      sql += vbCrLf & ", ('TP','TRAPANI')"
      sql += vbCrLf & ", ('TR','TERNI')"
      sql += vbCrLf & ", ('TS','TRIESTE')"
      sql += vbCrLf & ", ('TV','TREVISO')"
      sql += vbCrLf & ", ('UD','UDINE')"
      sql += vbCrLf & ", ('VA','VARESE')"
      sql += vbCrLf & ", ('VB','VERBANIA')"
      sql += vbCrLf & ", ('VC','VERCELLI')"
      sql += vbCrLf & ", ('VE','VENEZIA')"
      sql += vbCrLf & ", ('VI','VICENZA')"
      sql += vbCrLf & ", ('VR','VERONA')"
      sql += vbCrLf & ", ('VS','MEDIO CAMPIDANO')"
      sql += vbCrLf & ", ('VT','VITERBO')"
      sql += vbCrLf & ", ('VV','VIBO VALENTIA')"


      ' As with the regions, an error here leads to SalvaInTxtComando and then, through Resume
      ' Next, to Exit Sub.
      cn.Execute(sql)

      Exit Sub
Errore:    ' in caso di errore
      SalvaInTxtComando(sql)
      Resume Next
   End Sub
End Module
