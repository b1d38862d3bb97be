' Fills four F24 lookup tables with fixed rows: collection offices with three 0/1 flags, other
' pension and insurance bodies, territory codes, and payment-type letters. Each public routine
' builds one multi-row INSERT in the shared sql string and sends it to the database with a single
' cn.Execute call. The routines write to different tables and do not depend on each other, so
' their call order does not matter. On any error, the handler passes the statement text to
' SalvaInTxtComando and resumes, so a failed load returns normally and the caller is never told.
' Calling a routine a second time inserts the same rows again, unless the table rejects
' duplicates.
Partial Module AgenziaDelleEntrateDati


    ''' <summary>
    ''' Loads the list of collection offices: a numeric code, an office name and three flag columns.
    ''' Every row sets the first flag to 1. The other two flags appear only as 1,1; 1,0 and 0,0, so
    ''' in this data the last flag is 1 only when the middle one is.
    ''' </summary>
    Public Sub CaricaCodiciSediRiscossione()

        ' Any runtime error, whether from building the string or from the database call, jumps to
        ' the errore label below.
        On Error GoTo errore

        ' This first assignment replaces whatever an earlier routine left in sql. Without it, the
        ' new rows would be appended to an old statement.
        sql = "INSERT INTO F24_CodiciSediRiscossione ("
        sql = sql & vbCrLf & " Codice"
        sql = sql & vbCrLf & " , Sede "
        ' The three flag columns must stay in the same order as the three numbers in each row
        ' tuple, because values are matched to columns by position.
        sql = sql & vbCrLf & " , ContrVMediceContr "
        sql = sql & vbCrLf & " , ContrG_artComm "
        sql = sql & vbCrLf & " , ContrAltri "
        sql = sql & vbCrLf & ") VALUES "
        ' Only the first tuple has no leading comma. Each later line starts with " , " so rows can
        ' be added, removed or reordered without fixing the separators. The vbCrLf breaks are just
        ' whitespace to SQL, but they keep the text readable when SalvaInTxtComando saves it.
        sql = sql & vbCrLf & "  (100,'Agrigento', 1,1,1)"
        sql = sql & vbCrLf & " , (2791,'Alba C.O', 1,1,1)"
        sql = sql & vbCrLf & " , (200,'Alessandria', 1,1,1)"
        sql = sql & vbCrLf & " , (300,'Ancona', 1,1,1)"
        sql = sql & vbCrLf & " , (901,'Andria', 1,1,1)"
        ' Office codes are written without quotes, so they go in as numbers. A code such as 690
        ' (Fermo) or 391 (Jesi) has no leading zero to keep.
        sql = sql & vbCrLf & " , (7095,'Anzio', 1,0,0)"
        sql = sql & vbCrLf & " , (400,'Aosta', 1,1,1)"
        sql = sql & vbCrLf & " , (500,'Arezzo', 1,1,1)"
        sql = sql & vbCrLf & " , (890,'Ariano Irpino', 1,0,0)"
        sql = sql & vbCrLf & " , (600,'Ascoli Piceno', 1,1,1)"
        sql = sql & vbCrLf & " , (700,'Asti', 1,1,1)"
        sql = sql & vbCrLf & " , (800,'Avellino', 1,1,1)"
        sql = sql & vbCrLf & " , (2001,'Aversa', 1,1,1)"
        sql = sql & vbCrLf & " , (3802,'Avezzano', 1,1,1)"
        sql = sql & vbCrLf & " , (4892,'Barcellona Pozzo di Gotto', 1,0,0)"
        sql = sql & vbCrLf & " , (900,'Bari', 1,1,1)"
        sql = sql & vbCrLf & " , (7202,'Battipaglia', 1,1,1)"
        sql = sql & vbCrLf & " , (1000,'Belluno', 1,1,1)"
        sql = sql & vbCrLf & " , (1100,'Benevento', 1,1,1)"
        sql = sql & vbCrLf & " , (1200,'Bergamo', 1,1,1)"
        sql = sql & vbCrLf & " , (8901,'Biella', 1,1,1)"
        sql = sql & vbCrLf & " , (1300,'Bologna', 1,1,1)"
        sql = sql & vbCrLf & " , (1400,'Bolzano', 1,1,1)"
        sql = sql & vbCrLf & " , (1500,'Brescia', 1,1,1)"
        sql = sql & vbCrLf & " , (1600,'Brindisi', 1,1,1)"
        sql = sql & vbCrLf & " , (8790,'Busto Arsizio C.O.', 1,1,1)"
        sql = sql & vbCrLf & " , (1700,'Cagliari', 1,1,1)"
        sql = sql & vbCrLf & " , (2190,'Caltagirone', 1,0,0)"
        sql = sql & vbCrLf & " , (1800,'Caltanissetta', 1,1,1)"
        sql = sql & vbCrLf & " , (1900,'Campobasso', 1,1,1)"
        sql = sql & vbCrLf & " , (2490,'Cantù', 1,0,0)"
        sql = sql & vbCrLf & " , (4101,'Casarano', 1,1,1)"
        sql = sql & vbCrLf & " , (2000,'Caserta', 1,1,1)"
        sql = sql & vbCrLf & " , (3301,'Cassino', 1,1,1)"
        sql = sql & vbCrLf & " , (5101,'Castellammare di Stabia', 1,1,1)"
        sql = sql & vbCrLf & " , (2591,'Castrovillari', 1,0,0)"
        sql = sql & vbCrLf & " , (2100,'Catania', 1,1,1)"
        sql = sql & vbCrLf & " , (2200,'Catanzaro', 1,1,1)"
        sql = sql & vbCrLf & " , (8691,'Cervignano del Friuli', 1,0,0)"
        sql = sql & vbCrLf & " , (3290,'Cesena C.O.', 1,1,1)"
        sql = sql & vbCrLf & " , (1595,'Chiari', 1,0,0)"
        sql = sql & vbCrLf & " , (8192,'Chieri', 1,0,0)"
        sql = sql & vbCrLf & " , (2300,'Chieti', 1,1,1)"
        sql = sql & vbCrLf & " , (8891,'Chioggia', 1,0,0)"
        sql = sql & vbCrLf & " , (8193,'Chivasso', 1,0,0)"
        ' The backtick stands in for an apostrophe inside the name. A real single quote would end
        ' the SQL string literal early and break the whole statement.
        sql = sql & vbCrLf & " , (5801,'Citta` di Castello', 1,1,1)"
        sql = sql & vbCrLf & " , (5490,'Cittadella', 1,0,0)"
        sql = sql & vbCrLf & " , (7006,'Civitavecchia', 1,1,1)"
        sql = sql & vbCrLf & " , (8106,'Collegno', 1,1,1)"
        sql = sql & vbCrLf & " , (2400,'Como', 1,1,1)"
        sql = sql & vbCrLf & " , (8490,'Conegliano C.O.', 1,1,1)"
        sql = sql & vbCrLf & " , (2500,'Cosenza', 1,1,1)"
        sql = sql & vbCrLf & " , (2600,'Cremona', 1,1,1)"
        sql = sql & vbCrLf & " , (2203,'Crotone', 1,1,1)"
        sql = sql & vbCrLf & " , (2700,'Cuneo', 1,1,1)"
        sql = sql & vbCrLf & " , (4995,'Desio (C.O.)', 1,1,1)"
        sql = sql & vbCrLf & " , (3090,'Empoli C.O', 1,1,1)"
        sql = sql & vbCrLf & " , (2800,'Enna', 1,1,1)"
        sql = sql & vbCrLf & " , (5992,'Fano', 1,0,0)"
        sql = sql & vbCrLf & " , (690,'Fermo', 1,1,1)"
        sql = sql & vbCrLf & " , (2900,'Ferrara', 1,1,1)"
        sql = sql & vbCrLf & " , (3000,'Firenze', 1,1,1)"
        sql = sql & vbCrLf & " , (3100,'Foggia', 1,1,1)"
        sql = sql & vbCrLf & " , (5890,'Foligno', 1,0,0)"
        sql = sql & vbCrLf & " , (3200,'Forli`', 1,1,1)"
        sql = sql & vbCrLf & " , (3300,'Frosinone', 1,1,1)"
        sql = sql & vbCrLf & " , (3400,'Genova', 1,1,1)"
        sql = sql & vbCrLf & " , (993,'Gioia del Colle', 1,0,0)"
        sql = sql & vbCrLf & " , (5199,'Giugliano', 1,0,0)"
        sql = sql & vbCrLf & " , (3500,'Gorizia', 1,1,1)"
        sql = sql & vbCrLf & " , (3600,'Grosseto', 1,1,1)"
        ' Grottaferrata is one of the 1,1,0 rows: first and second flag set, third clear. Compare
        ' Anzio (1,0,0) and Agrigento (1,1,1).
        sql = sql & vbCrLf & " , (7074,'Grottaferrata', 1,1,0)"
        sql = sql & vbCrLf & " , (6891,'Guastalla', 1,0,0)"
        sql = sql & vbCrLf & " , (7099,'Guidonia', 1,1,0)"
        sql = sql & vbCrLf & " , (1701,'Iglesias', 1,1,1)"
        sql = sql & vbCrLf & " , (1301,'Imola', 1,1,1)"
        sql = sql & vbCrLf & " , (3700,'Imperia', 1,1,1)"
        sql = sql & vbCrLf & " , (9400,'Isernia', 1,1,1)"
        sql = sql & vbCrLf & " , (8102,'Ivrea', 1,1,1)"
        sql = sql & vbCrLf & " , (391,'Jesi', 1,0,0)"
        sql = sql & vbCrLf & " , (3900,'La Spezia', 1,1,1)"
        sql = sql & vbCrLf & " , (2201,'Lamezia Terme', 1,1,1)"
        sql = sql & vbCrLf & " , (3800,'L`Aquila', 1,1,1)"
        sql = sql & vbCrLf & " , (4000,'Latina', 1,1,1)"
        sql = sql & vbCrLf & " , (4100,'Lecce', 1,1,1)"
        sql = sql & vbCrLf & " , (2401,'Lecco', 1,1,1)"
        sql = sql & vbCrLf & " , (9090,'Legnago', 1,0,0)"
        sql = sql & vbCrLf & " , (4200,'Livorno', 1,1,1)"
        sql = sql & vbCrLf & " , (6791,'Locri', 1,0,0)"
        sql = sql & vbCrLf & " , (4927,'Lodi', 1,1,1)"
        sql = sql & vbCrLf & " , (4300,'Lucca', 1,1,1)"
        sql = sql & vbCrLf & " , (6691,'Lugo', 1,0,0)"
        sql = sql & vbCrLf & " , (4400,'Macerata', 1,1,1)"
        sql = sql & vbCrLf & " , (7890,'Manduria', 1,0,0)"
        sql = sql & vbCrLf & " , (1594,'Manerbio', 1,0,0)"
        sql = sql & vbCrLf & " , (4500,'Mantova', 1,1,1)"
        sql = sql & vbCrLf & " , (4600,'Massa Carrara', 1,1,1)"
        sql = sql & vbCrLf & " , (4700,'Matera', 1,1,1)"
        sql = sql & vbCrLf & " , (4991,'Melegnano', 1,0,0)"
        sql = sql & vbCrLf & " , (6490,'Melfi', 1,0,0)"
        sql = sql & vbCrLf & " , (1491,'Merano', 1,0,0)"
        sql = sql & vbCrLf & " , (4800,'Messina', 1,1,1)"
        sql = sql & vbCrLf & " , (8894,'Mestre1', 1,0,0)"
        sql = sql & vbCrLf & " , (4900,'Milano', 1,1,1)"
        sql = sql & vbCrLf & " , (4905,'Milano Corvetto', 1,1,1)"
        sql = sql & vbCrLf & " , (4904,'Milano Fiori', 1,1,1)"
        sql = sql & vbCrLf & " , (4908,'Milano Legnano', 1,1,1)"
        sql = sql & vbCrLf & " , (4903,'Milano Missori', 1,1,1)"
        sql = sql & vbCrLf & " , (4902,'Milano Nord', 1,1,1)"
        sql = sql & vbCrLf & " , (4909,'Milano Seregno (C.O.)', 1,1,1)"
        sql = sql & vbCrLf & " , (5000,'Modena', 1,1,1)"
        sql = sql & vbCrLf & " , (6590,'Modica', 1,0,0)"
        sql = sql & vbCrLf & " , (8101,'Moncalieri', 1,1,1)"
        sql = sql & vbCrLf & " , (2792,'Mondovì', 1,0,0)"
        sql = sql & vbCrLf & " , (7094,'Monterotondo', 1,0,0)"
        sql = sql & vbCrLf & " , (4901,'Monza', 1,1,1)"
        sql = sql & vbCrLf & " , (5100,'Napoli', 1,1,1)"
        sql = sql & vbCrLf & " , (5103,'Napoli Arzano', 1,1,1)"
        sql = sql & vbCrLf & " , (5104,'Napoli Soccavo', 1,1,1)"
        sql = sql & vbCrLf & " , (5105,'Napoli Vomero', 1,1,1)"
        sql = sql & vbCrLf & " , (4190,'Nardò', 1,1,0)"
        sql = sql & vbCrLf & " , (7201,'Nocera Inferiore', 1,1,1)"
        sql = sql & vbCrLf & " , (5102,'Nola', 1,1,1)"
        sql = sql & vbCrLf & " , (7601,'Noto', 1,1,1)"
        sql = sql & vbCrLf & " , (5200,'Novara', 1,1,1)"
        sql = sql & vbCrLf & " , (5300,'Nuoro', 1,1,1)"
        sql = sql & vbCrLf & " , (7390,'Olbia', 1,0,0)"
        sql = sql & vbCrLf & " , (8191,'Orbassano', 1,0,0)"
        sql = sql & vbCrLf & " , (9500,'Oristano', 1,1,1)"
        sql = sql & vbCrLf & " , (5400,'Padova', 1,1,1)"
        sql = sql & vbCrLf & " , (5500,'Palermo', 1,1,1)"
        sql = sql & vbCrLf & " , (5502,'Palermo Sud Ovest', 1,1,1)"
        sql = sql & vbCrLf & " , (7096,'Palestrina', 1,1,0)"
        sql = sql & vbCrLf & " , (6790,'Palmi', 1,0,0)"
        sql = sql & vbCrLf & " , (2590,'Paola', 1,0,0)"
        sql = sql & vbCrLf & " , (5600,'Parma', 1,1,1)"
        sql = sql & vbCrLf & " , (5700,'Pavia', 1,1,1)"
        sql = sql & vbCrLf & " , (5800,'Perugia', 1,1,1)"
        sql = sql & vbCrLf & " , (5900,'Pesaro', 1,1,1)"
        sql = sql & vbCrLf & " , (6000,'Pescara', 1,1,1)"
        sql = sql & vbCrLf & " , (6100,'Piacenza', 1,1,1)"
        sql = sql & vbCrLf & " , (8105,'Pinerolo', 1,1,1)"
        sql = sql & vbCrLf & " , (4201,'Piombino', 1,1,1)"
        sql = sql & vbCrLf & " , (6200,'Pisa', 1,1,1)"
        sql = sql & vbCrLf & " , (6300,'Pistoia', 1,1,1)"
        sql = sql & vbCrLf & " , (7015,'Pomezia', 1,1,1)"
        sql = sql & vbCrLf & " , (9300,'Pordenone', 1,1,1)"
        sql = sql & vbCrLf & " , (6400,'Potenza', 1,1,1)"
        sql = sql & vbCrLf & " , (5106,'Pozzuoli', 1,1,1)"
        sql = sql & vbCrLf & " , (3001,'Prato', 1,1,1)"
        sql = sql & vbCrLf & " , (1791,'Quartu Sant`Elena', 1,0,0)"
        sql = sql & vbCrLf & " , (6500,'Ragusa', 1,1,1)"
        sql = sql & vbCrLf & " , (6600,'Ravenna', 1,1,1)"
        sql = sql & vbCrLf & " , (6700,'Reggio Calabria', 1,1,1)"
        sql = sql & vbCrLf & " , (6800,'Reggio Emilia', 1,1,1)"
        sql = sql & vbCrLf & " , (6900,'Rieti', 1,1,1)"
        sql = sql & vbCrLf & " , (3201,'Rimini', 1,1,1)"
        sql = sql & vbCrLf & " , (7000,'Roma', 1,1,1)"
        sql = sql & vbCrLf & " , (7012,'Roma Aurelio', 1,1,1)"
        sql = sql & vbCrLf & " , (7009,'Roma Casilino Prenestino', 1,1,1)"
        sql = sql & vbCrLf & " , (7005,'Roma Centro', 1,1,1)"
        sql = sql & vbCrLf & " , (7001,'Roma Eur', 1,1,1)"
        sql = sql & vbCrLf & " , (7014,'Roma Flaminio', 1,1,1)"
        sql = sql & vbCrLf & " , (7004,'Roma Montesacro', 1,1,1)"
        sql = sql & vbCrLf & " , (7002,'Roma Monteverde', 1,1,1)"
        sql = sql & vbCrLf & " , (7003,'Roma Ostia Lido', 1,1,1)"
        sql = sql & vbCrLf & " , (7013,'Roma Tiburtino', 1,1,1)"
        sql = sql & vbCrLf & " , (7010,'Roma Tuscolano', 1,1,1)"
        sql = sql & vbCrLf & " , (2501,'Rossano Calabro', 1,1,1)"
        sql = sql & vbCrLf & " , (7100,'Rovigo', 1,1,1)"
        sql = sql & vbCrLf & " , (7200,'Salerno', 1,1,1)"
        sql = sql & vbCrLf & " , (8801,'San Dona` di Piave', 1,1,1)"
        sql = sql & vbCrLf & " , (1393,'San Lazzaro di Savena', 1,0,0)"
        sql = sql & vbCrLf & " , (3191,'San Severo', 1,0,0)"
        sql = sql & vbCrLf & " , (4891,'Santa Teresa di Riva', 1,0,0)"
        sql = sql & vbCrLf & " , (7300,'Sassari', 1,1,1)"
        sql = sql & vbCrLf & " , (5094,'Sassuolo', 1,0,0)"
        sql = sql & vbCrLf & " , (7400,'Savona', 1,1,1)"
        sql = sql & vbCrLf & " , (3093,'Scandicci', 1,0,0)"
        sql = sql & vbCrLf & " , (101,'Sciacca', 1,1,1)"
        sql = sql & vbCrLf & " , (3094,'Sesto Fiorentino', 1,0,0)"
        sql = sql & vbCrLf & " , (4955,'Sesto San Giovanni', 1,1,1)"
        sql = sql & vbCrLf & " , (3401,'Sestri Levante', 1,1,1)"
        sql = sql & vbCrLf & " , (3402,'Sestri Ponente', 1,1,1)"
        sql = sql & vbCrLf & " , (7500,'Siena', 1,1,1)"
        sql = sql & vbCrLf & " , (7600,'Siracusa', 1,1,1)"
        sql = sql & vbCrLf & " , (7700,'Sondrio', 1,1,1)"
        sql = sql & vbCrLf & " , (3801,'Sulmona', 1,1,1)"
        sql = sql & vbCrLf & " , (7800,'Taranto', 1,1,1)"
        sql = sql & vbCrLf & " , (7900,'Teramo', 1,1,1)"
        sql = sql & vbCrLf & " , (1990,'Termoli', 1,0,0)"
        sql = sql & vbCrLf & " , (8000,'Terni', 1,1,1)"
        sql = sql & vbCrLf & " , (4091,'Terracina', 1,0,0)"
        sql = sql & vbCrLf & " , (7091,'Tivoli', 1,1,0)"
        sql = sql & vbCrLf & " , (8100,'Torino', 1,1,1)"
        sql = sql & vbCrLf & " , (8103,'Torino Nord', 1,1,1)"
        sql = sql & vbCrLf & " , (8200,'Trapani', 1,1,1)"
        sql = sql & vbCrLf & " , (8300,'Trento', 1,1,1)"
        sql = sql & vbCrLf & " , (8400,'Treviso', 1,1,1)"
        sql = sql & vbCrLf & " , (8500,'Trieste', 1,1,1)"
        sql = sql & vbCrLf & " , (8600,'Udine', 1,1,1)"
        sql = sql & vbCrLf & " , (5290,'V.C.O. - Verbano Cusio Ossola', 1,1,1)"
        sql = sql & vbCrLf & " , (8700,'Varese', 1,1,1)"
        sql = sql & vbCrLf & " , (2391,'Vasto', 1,1,0)"
        sql = sql & vbCrLf & " , (7092,'Velletri', 1,1,0)"
        sql = sql & vbCrLf & " , (8800,'Venezia', 1,1,1)"
        sql = sql & vbCrLf & " , (8900,'Vercelli', 1,1,1)"
        sql = sql & vbCrLf & " , (9000,'Verona', 1,1,1)"
        sql = sql & vbCrLf & " , (2202,'Vibo Valenzia', 1,1,1)"
        sql = sql & vbCrLf & " , (9100,'Vicenza', 1,1,1)"
        sql = sql & vbCrLf & " , (5791,'Vigevano', 1,0,0)"
        sql = sql & vbCrLf & " , (4979,'Vimercate', 1,0,0)"
        sql = sql & vbCrLf & " , (9200,'Viterbo', 1,1,1)"

        ' All office rows go in one statement, so one bad row, for example a duplicate if the
        ' table has a unique key, makes the entire Execute fail. Only then does control reach the
        ' handler.
        cn.Execute(sql)

        ' Exit Sub keeps a successful run from falling through into the errore block and saving a
        ' statement that did not fail.
        Exit Sub
errore:
        ' Saves the full statement text that failed, so it can be inspected or rerun by hand
        ' later.
        SalvaInTxtComando(sql)
        ' Resume Next continues at the statement after the one that failed. After a failed Execute
        ' that statement is Exit Sub, so the routine returns quietly and the error is cleared.
        Resume Next
    End Sub

    ''' <summary>
    ''' Loads the other pension and insurance bodies as pairs of a four-character code and a name,
    ''' using the same build, execute and log pattern as the office loader.
    ''' </summary>
    Public Sub CaricaAltriEntiPreviEdAss()

        On Error GoTo errore

        ' Starting again with a plain assignment discards any earlier text in sql, so only this
        ' INSERT is sent.
        sql = "INSERT INTO F24_AltriEntiPreviEdAss ("
        sql = sql & vbCrLf & " Codice "
        sql = sql & vbCrLf & " , Descrizione "
        sql = sql & vbCrLf & ") VALUES "
        ' Codes here are quoted strings, so '0001' keeps all four characters, leading zeros
        ' included. An unquoted 0001 would become the number 1.
        sql = sql & vbCrLf & "  ('0001', 'ENPALS')"
        sql = sql & vbCrLf & " , ('0002', 'INPDAI')"
        sql = sql & vbCrLf & " , ('0003', 'INPDAP')"
        sql = sql & vbCrLf & " , ('0004', 'Fondi pensione Trentino Alto Adige')"
        sql = sql & vbCrLf & " , ('0005', 'Consulenti del Lavoro')"
        sql = sql & vbCrLf & " , ('0006', 'ENPACL')"
        sql = sql & vbCrLf & " , ('0007', 'ENPAP')"
        sql = sql & vbCrLf & " , ('0008', 'EPAP')"
        sql = sql & vbCrLf & " , ('0009', 'EPPI')"
        sql = sql & vbCrLf & " , ('0010', 'CNPR')"
        sql = sql & vbCrLf & " , ('0011', 'INARCASSA')"
        sql = sql & vbCrLf & " , ('0012', 'ENPAB')"
        ' The last tuple has no trailing comma. A new row must be added as its own " , (...)"
        ' line, or the VALUES list becomes invalid.
        sql = sql & vbCrLf & " , ('0013', 'CASSA FORENSE')"

        ' The multi-row VALUES list needs a database engine that accepts several row tuples in a
        ' single INSERT.
        cn.Execute(sql)

        Exit Sub
errore:
        SalvaInTxtComando(sql)
        ' As in the other routines, the error is logged and then dropped, and the routine returns
        ' to its caller as if it had succeeded.
        Resume Next
    End Sub

    ''' <summary>
    ''' Loads territory codes: small numeric codes, each paired with a description of the group of
    ''' municipalities it covers.
    ''' </summary>
    Public Sub CaricaT1Territorio()

        On Error GoTo errore

        ' The target table name differs from the other routines here. Each routine writes only to
        ' its own table.
        sql = "INSERT INTO F24_T1CodTerritorio ("
        sql = sql & vbCrLf & "  Codice"
        sql = sql & vbCrLf & " , Territorio  "
        sql = sql & vbCrLf & ") VALUES "
        ' Codes 3, 7, 18 and 20 are each tied to one named province or region, and 99 covers the
        ' remaining municipalities.
        sql = sql & vbCrLf & "   (3,'Per i comuni della provincia autonoma di BOLZANO')"
        sql = sql & vbCrLf & " , (7,'Per i comuni della regione FRIULI VENEZIA GUILIA')"
        sql = sql & vbCrLf & " , (18,'Per i comuni della provincia autonoma di TRENTO')"
        ' The backtick in VALLE D`AOSTA replaces an apostrophe so the quoted SQL literal is not
        ' closed early.
        sql = sql & vbCrLf & " , (20,'Per i comuni della regione VALLE D`AOSTA')"
        sql = sql & vbCrLf & " , (99,'Per i RESTANTI COMUNI')"

        ' Five rows go in one statement, so either the statement succeeds or its text is handed to
        ' SalvaInTxtComando.
        cn.Execute(sql)

        Exit Sub
errore:
        SalvaInTxtComando(sql)
        Resume Next
    End Sub

    ''' <summary>
    ''' Loads payment-type codes, each a single letter with a description.
    ''' </summary>
    Public Sub CaricaF24ElideTipiVer()

        On Error GoTo errore

        ' Like the other loaders, this one overwrites the shared sql string before adding its
        ' rows.
        sql = "INSERT INTO F24Elide_TipiVer ("
        sql = sql & vbCrLf & "  Codice"
        sql = sql & vbCrLf & " , Descrizione "
        sql = sql & vbCrLf & ") VALUES "
        ' Codes are quoted one-character strings, and the rows are not in alphabetical order. Any
        ' ordering therefore has to come from the query that reads the table.
        sql = sql & vbCrLf & "  ('G', 'A.G.C.M.')"
        sql = sql & vbCrLf & " , ('A', 'AUTOVEICOLO')"
        sql = sql & vbCrLf & " , ('F', 'IDENTIFICATIVO REGISTRO')"
        sql = sql & vbCrLf & " , ('U', 'IDENTIFICATIVO UIBM')"
        sql = sql & vbCrLf & " , ('I', 'INPS/INPDAP')"
        sql = sql & vbCrLf & " , ('M', 'MOTOVEICOLO')"
        ' The R row's description lists several cases joined by commas. The commas sit inside the
        ' quoted literal, so they do not split the tuple.
        sql = sql & vbCrLf & " , ('R', 'RIMORCHIO, REGOLARIZZAZIONE, ALTRO')"

        ' A single Execute sends all seven rows. A failure at this point is only recorded in the
        ' text file, never raised.
        cn.Execute(sql)

        Exit Sub
errore:
        ' The same handler pattern as the other routines: it keeps a copy of the failed statement,
        ' and the following Resume Next makes the routine exit normally.
        SalvaInTxtComando(sql)
        Resume Next
    End Sub
End Module
