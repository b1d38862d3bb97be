' Fills four lookup tables with fixed reference rows, one Public Sub per table, each building a
' single multi-row INSERT statement in sql and running it once through cn.Execute. All four share
' the same variable sql and the same connection cn, so cn must be open before any of them is
' called, and each sub overwrites whatever sql held before. The subs do not depend on one another
' and can run in any order, but calling one twice sends the same rows again. On a runtime error
' the statement text goes to SalvaInTxtComando and the sub ends.
Partial Module AgenziaDelleEntrateDati


    ''' <summary>
    ''' Loads F24_CodiciSediRiscossione with one row per office: an integer Codice, the Sede name
    ''' and three 0/1 flags. The rows are listed alphabetically by Sede, not by Codice, so a new
    ''' office goes in at its alphabetical place.
    ''' </summary>
    Public Sub CaricaCodiciSediRiscossione()
        ' An error anywhere below jumps to Errore. In practice that means a failure of cn.Execute,
        ' since the string concatenation itself does not touch the database.
        On Error GoTo Errore

        ' Assigning with = rather than += resets sql, so text left over from an earlier sub or
        ' call is discarded before this statement is built.
        sql = "INSERT INTO F24_CodiciSediRiscossione ("
        sql += vbCrLf & " Codice"
        sql += vbCrLf & " , Sede "
        sql += vbCrLf & " , ContrVMediceContr "
        sql += vbCrLf & " , ContrG_artComm "
        sql += vbCrLf & " , ContrAltri "
        ' Each vbCrLf puts one value tuple per line. The database ignores the breaks, but they
        ' keep the text that is passed to SalvaInTxtComando readable row by row.
        sql += vbCrLf & ") VALUES "
        ' The first tuple has no leading comma, and every later tuple starts with " , ". A row
        ' added after the last one needs that prefix, and a trailing comma after the final tuple
        ' would make the statement invalid.
        sql += vbCrLf & "  (100,'Agrigento', 1,1,1)"
        sql += vbCrLf & " , (2791,'Alba C.O', 1,1,1)"
        sql += vbCrLf & " , (200,'Alessandria', 1,1,1)"
        sql += vbCrLf & " , (300,'Ancona', 1,1,1)"
        sql += vbCrLf & " , (901,'Andria', 1,1,1)"
        ' The flags are positional and follow the column list order: ContrVMediceContr,
        ' ContrG_artComm, ContrAltri. Here Anzio (7095) gets 1,0,0, so only ContrVMediceContr is
        ' set. Every row in this list has 1 in that first flag.
        sql += vbCrLf & " , (7095,'Anzio', 1,0,0)"
        sql += vbCrLf & " , (400,'Aosta', 1,1,1)"
        sql += vbCrLf & " , (500,'Arezzo', 1,1,1)"
        sql += vbCrLf & " , (890,'Ariano Irpino', 1,0,0)"
        sql += vbCrLf & " , (600,'Ascoli Piceno', 1,1,1)"
        sql += vbCrLf & " , (700,'Asti', 1,1,1)"
        sql += vbCrLf & " , (800,'Avellino', 1,1,1)"
        sql += vbCrLf & " , (2001,'Aversa', 1,1,1)"
        sql += vbCrLf & " , (3802,'Avezzano', 1,1,1)"
        sql += vbCrLf & " , (4892,'Barcellona Pozzo di Gotto', 1,0,0)"
        sql += vbCrLf & " , (900,'Bari', 1,1,1)"
        sql += vbCrLf & " , (7202,'Battipaglia', 1,1,1)"
        sql += vbCrLf & " , (1000,'Belluno', 1,1,1)"
        sql += vbCrLf & " , (1100,'Benevento', 1,1,1)"
        sql += vbCrLf & " , (1200,'Bergamo', 1,1,1)"
        sql += vbCrLf & " , (8901,'Biella', 1,1,1)"
        sql += vbCrLf & " , (1300,'Bologna', 1,1,1)"
        sql += vbCrLf & " , (1400,'Bolzano', 1,1,1)"
        sql += vbCrLf & " , (1500,'Brescia', 1,1,1)"
        sql += vbCrLf & " , (1600,'Brindisi', 1,1,1)"
        sql += vbCrLf & " , (8790,'Busto Arsizio C.O.', 1,1,1)"
        sql += vbCrLf & " , (1700,'Cagliari', 1,1,1)"
        sql += vbCrLf & " , (2190,'Caltagirone', 1,0,0)"
        sql += vbCrLf & " , (1800,'Caltanissetta', 1,1,1)"
        sql += vbCrLf & " , (1900,'Campobasso', 1,1,1)"
        sql += vbCrLf & " , (2490,'Cantù', 1,0,0)"
        sql += vbCrLf & " , (4101,'Casarano', 1,1,1)"
        sql += vbCrLf & " , (2000,'Caserta', 1,1,1)"
        sql += vbCrLf & " , (3301,'Cassino', 1,1,1)"
        sql += vbCrLf & " , (5101,'Castellammare di Stabia', 1,1,1)"
        sql += vbCrLf & " , (2591,'Castrovillari', 1,0,0)"
        sql += vbCrLf & " , (2100,'Catania', 1,1,1)"
        sql += vbCrLf & " , (2200,'Catanzaro', 1,1,1)"
        sql += vbCrLf & " , (8691,'Cervignano del Friuli', 1,0,0)"
        sql += vbCrLf & " , (3290,'Cesena C.O.', 1,1,1)"
        sql += vbCrLf & " , (1595,'Chiari', 1,0,0)"
        sql += vbCrLf & " , (8192,'Chieri', 1,0,0)"
        sql += vbCrLf & " , (2300,'Chieti', 1,1,1)"
        sql += vbCrLf & " , (8891,'Chioggia', 1,0,0)"
        sql += vbCrLf & " , (8193,'Chivasso', 1,0,0)"
        ' A backtick stands in for the apostrophe in Citta` di Castello. A real apostrophe would
        ' end the single-quoted SQL literal early and break the whole statement. The same
        ' convention appears in Forli`, L`Aquila, Quartu Sant`Elena and San Dona` di Piave.
        sql += vbCrLf & " , (5801,'Citta` di Castello', 1,1,1)"
        sql += vbCrLf & " , (5490,'Cittadella', 1,0,0)"
        sql += vbCrLf & " , (7006,'Civitavecchia', 1,1,1)"
        sql += vbCrLf & " , (8106,'Collegno', 1,1,1)"
        sql += vbCrLf & " , (2400,'Como', 1,1,1)"
        sql += vbCrLf & " , (8490,'Conegliano C.O.', 1,1,1)"
        sql += vbCrLf & " , (2500,'Cosenza', 1,1,1)"
        sql += vbCrLf & " , (2600,'Cremona', 1,1,1)"
        sql += vbCrLf & " , (2203,'Crotone', 1,1,1)"
        sql += vbCrLf & " , (2700,'Cuneo', 1,1,1)"
        sql += vbCrLf & " , (4995,'Desio (C.O.)', 1,1,1)"
        sql += vbCrLf & " , (3090,'Empoli C.O', 1,1,1)"
        sql += vbCrLf & " , (2800,'Enna', 1,1,1)"
        sql += vbCrLf & " , (5992,'Fano', 1,0,0)"
        sql += vbCrLf & " , (690,'Fermo', 1,1,1)"
        sql += vbCrLf & " , (2900,'Ferrara', 1,1,1)"
        sql += vbCrLf & " , (3000,'Firenze', 1,1,1)"
        sql += vbCrLf & " , (3100,'Foggia', 1,1,1)"
        sql += vbCrLf & " , (5890,'Foligno', 1,0,0)"
        sql += vbCrLf & " , (3200,'Forli`', 1,1,1)"
        sql += vbCrLf & " , (3300,'Frosinone', 1,1,1)"
        sql += vbCrLf & " , (3400,'Genova', 1,1,1)"
        sql += vbCrLf & " , (993,'Gioia del Colle', 1,0,0)"
        sql += vbCrLf & " , (5199,'Giugliano', 1,0,0)"
        sql += vbCrLf & " , (3500,'Gorizia', 1,1,1)"
        sql += vbCrLf & " , (3600,'Grosseto', 1,1,1)"
        ' This is one of the few rows with the pattern 1,1,0. Grottaferrata (7074) sets
        ' ContrVMediceContr and ContrG_artComm but not ContrAltri. The same mix appears for
        ' Guidonia, Nardò, Palestrina, Tivoli, Vasto and Velletri.
        sql += vbCrLf & " , (7074,'Grottaferrata', 1,1,0)"
        sql += vbCrLf & " , (6891,'Guastalla', 1,0,0)"
        sql += vbCrLf & " , (7099,'Guidonia', 1,1,0)"
        sql += vbCrLf & " , (1701,'Iglesias', 1,1,1)"
        sql += vbCrLf & " , (1301,'Imola', 1,1,1)"
        sql += vbCrLf & " , (3700,'Imperia', 1,1,1)"
        sql += vbCrLf & " , (9400,'Isernia', 1,1,1)"
        sql += vbCrLf & " , (8102,'Ivrea', 1,1,1)"
        sql += vbCrLf & " , (391,'Jesi', 1,0,0)"
        sql += vbCrLf & " , (3900,'La Spezia', 1,1,1)"
        sql += vbCrLf & " , (2201,'Lamezia Terme', 1,1,1)"
        sql += vbCrLf & " , (3800,'L`Aquila', 1,1,1)"
        sql += vbCrLf & " , (4000,'Latina', 1,1,1)"
        sql += vbCrLf & " , (4100,'Lecce', 1,1,1)"
        sql += vbCrLf & " , (2401,'Lecco', 1,1,1)"
        sql += vbCrLf & " , (9090,'Legnago', 1,0,0)"
        sql += vbCrLf & " , (4200,'Livorno', 1,1,1)"
        sql += vbCrLf & " , (6791,'Locri', 1,0,0)"
        sql += vbCrLf & " , (4927,'Lodi', 1,1,1)"
        sql += vbCrLf & " , (4300,'Lucca', 1,1,1)"
        sql += vbCrLf & " , (6691,'Lugo', 1,0,0)"
        sql += vbCrLf & " , (4400,'Macerata', 1,1,1)"
        sql += vbCrLf & " , (7890,'Manduria', 1,0,0)"
        sql += vbCrLf & " , (1594,'Manerbio', 1,0,0)"
        sql += vbCrLf & " , (4500,'Mantova', 1,1,1)"
        sql += vbCrLf & " , (4600,'Massa Carrara', 1,1,1)"
        sql += vbCrLf & " , (4700,'Matera', 1,1,1)"
        sql += vbCrLf & " , (4991,'Melegnano', 1,0,0)"
        sql += vbCrLf & " , (6490,'Melfi', 1,0,0)"
        sql += vbCrLf & " , (1491,'Merano', 1,0,0)"
        sql += vbCrLf & " , (4800,'Messina', 1,1,1)"
        sql += vbCrLf & " , (8894,'Mestre1', 1,0,0)"
        sql += vbCrLf & " , (4900,'Milano', 1,1,1)"
        sql += vbCrLf & " , (4905,'Milano Corvetto', 1,1,1)"
        sql += vbCrLf & " , (4904,'Milano Fiori', 1,1,1)"
        sql += vbCrLf & " , (4908,'Milano Legnano', 1,1,1)"
        sql += vbCrLf & " , (4903,'Milano Missori', 1,1,1)"
        sql += vbCrLf & " , (4902,'Milano Nord', 1,1,1)"
        sql += vbCrLf & " , (4909,'Milano Seregno (C.O.)', 1,1,1)"
        sql += vbCrLf & " , (5000,'Modena', 1,1,1)"
        sql += vbCrLf & " , (6590,'Modica', 1,0,0)"
        sql += vbCrLf & " , (8101,'Moncalieri', 1,1,1)"
        sql += vbCrLf & " , (2792,'Mondovì', 1,0,0)"
        sql += vbCrLf & " , (7094,'Monterotondo', 1,0,0)"
        sql += vbCrLf & " , (4901,'Monza', 1,1,1)"
        sql += vbCrLf & " , (5100,'Napoli', 1,1,1)"
        sql += vbCrLf & " , (5103,'Napoli Arzano', 1,1,1)"
        sql += vbCrLf & " , (5104,'Napoli Soccavo', 1,1,1)"
        sql += vbCrLf & " , (5105,'Napoli Vomero', 1,1,1)"
        sql += vbCrLf & " , (4190,'Nardò', 1,1,0)"
        sql += vbCrLf & " , (7201,'Nocera Inferiore', 1,1,1)"
        sql += vbCrLf & " , (5102,'Nola', 1,1,1)"
        sql += vbCrLf & " , (7601,'Noto', 1,1,1)"
        sql += vbCrLf & " , (5200,'Novara', 1,1,1)"
        sql += vbCrLf & " , (5300,'Nuoro', 1,1,1)"
        sql += vbCrLf & " , (7390,'Olbia', 1,0,0)"
        sql += vbCrLf & " , (8191,'Orbassano', 1,0,0)"
        sql += vbCrLf & " , (9500,'Oristano', 1,1,1)"
        sql += vbCrLf & " , (5400,'Padova', 1,1,1)"
        sql += vbCrLf & " , (5500,'Palermo', 1,1,1)"
        sql += vbCrLf & " , (5502,'Palermo Sud Ovest', 1,1,1)"
        sql += vbCrLf & " , (7096,'Palestrina', 1,1,0)"
        sql += vbCrLf & " , (6790,'Palmi', 1,0,0)"
        sql += vbCrLf & " , (2590,'Paola', 1,0,0)"
        sql += vbCrLf & " , (5600,'Parma', 1,1,1)"
        sql += vbCrLf & " , (5700,'Pavia', 1,1,1)"
        sql += vbCrLf & " , (5800,'Perugia', 1,1,1)"
        sql += vbCrLf & " , (5900,'Pesaro', 1,1,1)"
        sql += vbCrLf & " , (6000,'Pescara', 1,1,1)"
        sql += vbCrLf & " , (6100,'Piacenza', 1,1,1)"
        sql += vbCrLf & " , (8105,'Pinerolo', 1,1,1)"
        sql += vbCrLf & " , (4201,'Piombino', 1,1,1)"
        sql += vbCrLf & " , (6200,'Pisa', 1,1,1)"
        sql += vbCrLf & " , (6300,'Pistoia', 1,1,1)"
        sql += vbCrLf & " , (7015,'Pomezia', 1,1,1)"
        sql += vbCrLf & " , (9300,'Pordenone', 1,1,1)"
        sql += vbCrLf & " , (6400,'Potenza', 1,1,1)"
        sql += vbCrLf & " , (5106,'Pozzuoli', 1,1,1)"
        sql += vbCrLf & " , (3001,'Prato', 1,1,1)"
        sql += vbCrLf & " , (1791,'Quartu Sant`Elena', 1,0,0)"
        sql += vbCrLf & " , (6500,'Ragusa', 1,1,1)"
        sql += vbCrLf & " , (6600,'Ravenna', 1,1,1)"
        sql += vbCrLf & " , (6700,'Reggio Calabria', 1,1,1)"
        sql += vbCrLf & " , (6800,'Reggio Emilia', 1,1,1)"
        sql += vbCrLf & " , (6900,'Rieti', 1,1,1)"
        sql += vbCrLf & " , (3201,'Rimini', 1,1,1)"
        sql += vbCrLf & " , (7000,'Roma', 1,1,1)"
        sql += vbCrLf & " , (7012,'Roma Aurelio', 1,1,1)"
        sql += vbCrLf & " , (7009,'Roma Casilino Prenestino', 1,1,1)"
        sql += vbCrLf & " , (7005,'Roma Centro', 1,1,1)"
        sql += vbCrLf & " , (7001,'Roma Eur', 1,1,1)"
        sql += vbCrLf & " , (7014,'Roma Flaminio', 1,1,1)"
        sql += vbCrLf & " , (7004,'Roma Montesacro', 1,1,1)"
        sql += vbCrLf & " , (7002,'Roma Monteverde', 1,1,1)"
        sql += vbCrLf & " , (7003,'Roma Ostia Lido', 1,1,1)"
        sql += vbCrLf & " , (7013,'Roma Tiburtino', 1,1,1)"
        sql += vbCrLf & " , (7010,'Roma Tuscolano', 1,1,1)"
        sql += vbCrLf & " , (2501,'Rossano Calabro', 1,1,1)"
        sql += vbCrLf & " , (7100,'Rovigo', 1,1,1)"
        sql += vbCrLf & " , (7200,'Salerno', 1,1,1)"
        sql += vbCrLf & " , (8801,'San Dona` di Piave', 1,1,1)"
        sql += vbCrLf & " , (1393,'San Lazzaro di Savena', 1,0,0)"
        sql += vbCrLf & " , (3191,'San Severo', 1,0,0)"
        sql += vbCrLf & " , (4891,'Santa Teresa di Riva', 1,0,0)"
        sql += vbCrLf & " , (7300,'Sassari', 1,1,1)"
        sql += vbCrLf & " , (5094,'Sassuolo', 1,0,0)"
        sql += vbCrLf & " , (7400,'Savona', 1,1,1)"
        sql += vbCrLf & " , (3093,'Scandicci', 1,0,0)"
        sql += vbCrLf & " , (101,'Sciacca', 1,1,1)"
        sql += vbCrLf & " , (3094,'Sesto Fiorentino', 1,0,0)"
        sql += vbCrLf & " , (4955,'Sesto San Giovanni', 1,1,1)"
        sql += vbCrLf & " , (3401,'Sestri Levante', 1,1,1)"
        sql += vbCrLf & " , (3402,'Sestri Ponente', 1,1,1)"
        sql += vbCrLf & " , (7500,'Siena', 1,1,1)"
        sql += vbCrLf & " , (7600,'Siracusa', 1,1,1)"
        sql += vbCrLf & " , (7700,'Sondrio', 1,1,1)"
        sql += vbCrLf & " , (3801,'Sulmona', 1,1,1)"
        sql += vbCrLf & " , (7800,'Taranto', 1,1,1)"
        sql += vbCrLf & " , (7900,'Teramo', 1,1,1)"
        sql += vbCrLf & " , (1990,'Termoli', 1,0,0)"
        sql += vbCrLf & " , (8000,'Terni', 1,1,1)"
        sql += vbCrLf & " , (4091,'Terracina', 1,0,0)"
        sql += vbCrLf & " , (7091,'Tivoli', 1,1,0)"
        sql += vbCrLf & " , (8100,'Torino', 1,1,1)"
        sql += vbCrLf & " , (8103,'Torino Nord', 1,1,1)"
        sql += vbCrLf & " , (8200,'Trapani', 1,1,1)"
        sql += vbCrLf & " , (8300,'Trento', 1,1,1)"
        sql += vbCrLf & " , (8400,'Treviso', 1,1,1)"
        sql += vbCrLf & " , (8500,'Trieste', 1,1,1)"
        sql += vbCrLf & " , (8600,'Udine', 1,1,1)"
        sql += vbCrLf & " , (5290,'V.C.O. - Verbano Cusio Ossola', 1,1,1)"
        sql += vbCrLf & " , (8700,'Varese', 1,1,1)"
        sql += vbCrLf & " , (2391,'Vasto', 1,1,0)"
        sql += vbCrLf & " , (7092,'Velletri', 1,1,0)"
        sql += vbCrLf & " , (8800,'Venezia', 1,1,1)"
        sql += vbCrLf & " , (8900,'Vercelli', 1,1,1)"
        sql += vbCrLf & " , (9000,'Verona', 1,1,1)"
        sql += vbCrLf & " , (2202,'Vibo Valenzia', 1,1,1)"
        sql += vbCrLf & " , (9100,'Vicenza', 1,1,1)"
        sql += vbCrLf & " , (5791,'Vigevano', 1,0,0)"
        sql += vbCrLf & " , (4979,'Vimercate', 1,0,0)"
        sql += vbCrLf & " , (9200,'Viterbo', 1,1,1)"
        ' All rows travel in one statement, so one call sends about two hundred offices. If
        ' anything fails, the error handler runs once for the whole batch rather than once per
        ' row.
        cn.Execute(sql)
        Exit Sub
' When control arrives here, sql still holds the full statement that failed, because nothing
' reassigns it after the last concatenation.
Errore:
        SalvaInTxtComando(sql)
        ' Resume Next continues at the line after the one that raised the error. When cn.Execute
        ' fails, that line is Exit Sub, so the sub returns without retrying and without raising
        ' anything to the caller.
        Resume Next
    End Sub

    ''' <summary>
    ''' Loads F24_AltriEntiPreviEdAss with thirteen code/description pairs, using the same build,
    ''' execute and error-logging pattern as the sub above.
    ''' </summary>
    Public Sub CaricaAltriEntiPreviEdAss()
        On Error GoTo Errore

        sql = "INSERT INTO F24_AltriEntiPreviEdAss ("
        sql += vbCrLf & " Codice "
        sql += vbCrLf & " , Descrizione "
        sql += vbCrLf & ") VALUES "
        ' The codes are quoted literals, so they are sent as text in their four-digit form. For
        ' example, '0001' keeps its leading zeros instead of being sent as the number 1. New codes
        ' should keep the same width and quoting.
        sql += vbCrLf & "  ('0001', 'ENPALS')"
        sql += vbCrLf & " , ('0002', 'INPDAI')"
        sql += vbCrLf & " , ('0003', 'INPDAP')"
        sql += vbCrLf & " , ('0004', 'Fondi pensione Trentino Alto Adige')"
        sql += vbCrLf & " , ('0005', 'Consulenti del Lavoro')"
        sql += vbCrLf & " , ('0006', 'ENPACL')"
        sql += vbCrLf & " , ('0007', 'ENPAP')"
        sql += vbCrLf & " , ('0008', 'EPAP')"
        sql += vbCrLf & " , ('0009', 'EPPI')"
        sql += vbCrLf & " , ('0010', 'CNPR')"
        sql += vbCrLf & " , ('0011', 'INARCASSA')"
        sql += vbCrLf & " , ('0012', 'ENPAB')"
        sql += vbCrLf & " , ('0013', 'CASSA FORENSE')"
        ' If this insert fails, SalvaInTxtComando receives this sub's statement, because sql was
        ' reset at the start of the sub.
        cn.Execute(sql)
        Exit Sub
Errore:
        SalvaInTxtComando(sql)
        Resume Next
    End Sub


    ''' <summary>
    ''' Loads F24_T1CodTerritorio with five integer codes, each paired with a description of the
    ''' territory it applies to.
    ''' </summary>
    Public Sub CaricaT1Territorio()
        On Error GoTo Errore

        sql = "INSERT INTO F24_T1CodTerritorio ("
        sql += vbCrLf & "  Codice"
        sql += vbCrLf & " , Territorio  "
        sql += vbCrLf & ") VALUES "
        ' Codes here are unquoted integers, unlike the text codes in the other tables. A new row
        ' must keep Codice numeric to match the existing rows.
        sql += vbCrLf & "   (3,'Per i comuni della provincia autonoma di BOLZANO')"
        sql += vbCrLf & " , (7,'Per i comuni della regione FRIULI VENEZIA GUILIA')"
        sql += vbCrLf & " , (18,'Per i comuni della provincia autonoma di TRENTO')"
        ' The backtick in VALLE D`AOSTA avoids an apostrophe that would close the SQL string
        ' literal early.
        sql += vbCrLf & " , (20,'Per i comuni della regione VALLE D`AOSTA')"
        ' Code 99 is labelled as covering the remaining municipalities. It is the only row whose
        ' description does not name a specific province or region.
        sql += vbCrLf & " , (99,'Per i RESTANTI COMUNI')"
        cn.Execute(sql)
        Exit Sub
Errore:
        SalvaInTxtComando(sql)
        Resume Next
    End Sub

    ''' <summary>
    ''' Loads F24Elide_TipiVer with single-letter codes and their descriptions, following the same
    ''' pattern as the other subs.
    ''' </summary>
    Public Sub CaricaF24ElideTipiVer()
        On Error GoTo Errore

        sql = "INSERT INTO F24Elide_TipiVer ("
        sql += vbCrLf & "  Codice"
        sql += vbCrLf & " , Descrizione "
        sql += vbCrLf & ") VALUES "
        ' Rows are listed alphabetically by Descrizione, not by Codice, which is why 'G' comes
        ' before 'A'. Each code is one quoted character.
        sql += vbCrLf & "  ('G', 'A.G.C.M.')"
        sql += vbCrLf & " , ('A', 'AUTOVEICOLO')"
        sql += vbCrLf & " , ('F', 'IDENTIFICATIVO REGISTRO')"
        sql += vbCrLf & " , ('U', 'IDENTIFICATIVO UIBM')"
        sql += vbCrLf & " , ('I', 'INPS/INPDAP')"
        sql += vbCrLf & " , ('M', 'MOTOVEICOLO')"
        sql += vbCrLf & " , ('R', 'RIMORCHIO, REGOLARIZZAZIONE, ALTRO')"
        ' The seven letters G, A, F, U, I, M and R are all different within this statement, so no
        ' row repeats a code inside the batch.
        cn.Execute(sql)
        Exit Sub
Errore:
        ' As in the other subs, Resume Next after logging lands on Exit Sub, so a failed insert
        ' leaves F24Elide_TipiVer without these rows and the caller is not told.
        SalvaInTxtComando(sql)
        Resume Next
    End Sub

End Module
