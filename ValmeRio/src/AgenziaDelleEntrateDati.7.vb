' Fills four lookup tables with fixed reference rows: two-letter state codes, fiscal regime codes,
' document type codes with three 0/1 flags, and VAT nature codes. Each method builds one multi-row
' T-SQL INSERT in the module-level sql string and runs it with a single cn.Execute call, so all of
' a table's rows go in through one statement. The methods share only sql and cn and do not call
' each other, so they can run in any order, but each target table must already exist when its
' method runs. On a runtime error, a method passes the current sql text to SalvaInTxtComando and,
' through Resume Next, carries on instead of raising the error to its caller. Only CaricaFE_Traiva
' empties its table before inserting.
Partial Module AgenziaDelleEntrateDati

#Region "Tabella Stati"

    ''' <summary>
    ''' Inserts 249 rows into FE_Stati, each a two-letter code with an English name. ID is not in
    ''' the column list, so the table supplies its value. The table is not emptied first, so each
    ''' successful call adds the whole list again.
    ''' </summary>
    Public Sub CaricaFE_Stati()

        sql = "Create Table FE_Stati ("
        sql = sql & vbCrLf & "  ID [int] IDENTITY(1,1) NOT NULL"
        sql = sql & vbCrLf & " , Code char(2) NULL"
        sql = sql & vbCrLf & " , Nome nvarchar(50) NULL "

        ' From here to Exit Sub, any runtime error jumps to errori instead of reaching the caller.
        On Error GoTo errori
        ' Columns are listed as Code then Nome, so every tuple below puts the two-letter code
        ' first.
        sql = "INSERT INTO FE_Stati ("
        sql = sql & vbCrLf & " Code "
        sql = sql & vbCrLf & " , Nome "
        sql = sql & vbCrLf & ") VALUES "
        ' The first tuple has no leading comma and every later line starts with " , ". A row can
        ' be added anywhere after the first by copying a neighbour, but a new first row must drop
        ' its comma.
        sql = sql & vbCrLf & "   ('AF','Afghanistan')"
        sql = sql & vbCrLf & " , ('AX','Åland Islands')"
        sql = sql & vbCrLf & " , ('AL','Albania')"
        sql = sql & vbCrLf & " , ('DZ','Algeria')"
        sql = sql & vbCrLf & " , ('AS','American Samoa')"
        sql = sql & vbCrLf & " , ('AD','Andorra')"
        sql = sql & vbCrLf & " , ('AO','Angola')"
        sql = sql & vbCrLf & " , ('AI','Anguilla')"
        sql = sql & vbCrLf & " , ('AQ','Antarctica')"
        sql = sql & vbCrLf & " , ('AG','Antigua and Barbuda')"
        sql = sql & vbCrLf & " , ('AR','Argentina')"
        sql = sql & vbCrLf & " , ('AM','Armenia')"
        sql = sql & vbCrLf & " , ('AW','Aruba')"
        sql = sql & vbCrLf & " , ('AU','Australia')"
        sql = sql & vbCrLf & " , ('AT','Austria')"
        sql = sql & vbCrLf & " , ('AZ','Azerbaijan')"
        sql = sql & vbCrLf & " , ('BS','Bahamas')"
        sql = sql & vbCrLf & " , ('BH','Bahrain')"
        sql = sql & vbCrLf & " , ('BD','Bangladesh')"
        sql = sql & vbCrLf & " , ('BB','Barbados')"
        sql = sql & vbCrLf & " , ('BY','Belarus')"
        sql = sql & vbCrLf & " , ('BE','Belgium')"
        sql = sql & vbCrLf & " , ('BZ','Belize')"
        sql = sql & vbCrLf & " , ('BJ','Benin')"
        sql = sql & vbCrLf & " , ('BM','Bermuda')"
        sql = sql & vbCrLf & " , ('BT','Bhutan')"
        ' The double space after the comma is part of the stored name, so a lookup by Nome must
        ' match it exactly.
        sql = sql & vbCrLf & " , ('BO','Bolivia,  Plurinational State of')"
        sql = sql & vbCrLf & " , ('BQ','Bonaire,  Sint Eustatius and Saba')"
        sql = sql & vbCrLf & " , ('BA','Bosnia and Herzegovina')"
        sql = sql & vbCrLf & " , ('BW','Botswana')"
        sql = sql & vbCrLf & " , ('BV','Bouvet Island')"
        sql = sql & vbCrLf & " , ('BR','Brazil')"
        sql = sql & vbCrLf & " , ('IO','British Indian Ocean Territory')"
        sql = sql & vbCrLf & " , ('BN','Brunei Darussalam')"
        sql = sql & vbCrLf & " , ('BG','Bulgaria')"
        sql = sql & vbCrLf & " , ('BF','Burkina Faso')"
        sql = sql & vbCrLf & " , ('BI','Burundi')"
        sql = sql & vbCrLf & " , ('KH','Cambodia')"
        sql = sql & vbCrLf & " , ('CM','Cameroon')"
        sql = sql & vbCrLf & " , ('CA','Canada')"
        sql = sql & vbCrLf & " , ('CV','Cape Verde')"
        sql = sql & vbCrLf & " , ('KY','Cayman Islands')"
        sql = sql & vbCrLf & " , ('CF','Central African Republic')"
        sql = sql & vbCrLf & " , ('TD','Chad')"
        sql = sql & vbCrLf & " , ('CL','Chile')"
        sql = sql & vbCrLf & " , ('CN','China')"
        sql = sql & vbCrLf & " , ('CX','Christmas Island')"
        sql = sql & vbCrLf & " , ('CC','Cocos (Keeling) Islands')"
        sql = sql & vbCrLf & " , ('CO','Colombia')"
        sql = sql & vbCrLf & " , ('KM','Comoros')"
        sql = sql & vbCrLf & " , ('CG','Congo')"
        sql = sql & vbCrLf & " , ('CD','Congo,  the Democratic Republic of the')"
        sql = sql & vbCrLf & " , ('CK','Cook Islands')"
        sql = sql & vbCrLf & " , ('CR','Costa Rica')"
        ' An apostrophe inside a name is written as a backtick, as in Cote d`Ivoire. A plain
        ' single quote would close the T-SQL string literal and break the entire statement. A real
        ' apostrophe would have to be doubled as '' instead.
        sql = sql & vbCrLf & " , ('CI','Cote d`Ivoire')"
        sql = sql & vbCrLf & " , ('HR','Croatia')"
        sql = sql & vbCrLf & " , ('CU','Cuba')"
        sql = sql & vbCrLf & " , ('CW','Curasao')"
        sql = sql & vbCrLf & " , ('CY','Cyprus')"
        sql = sql & vbCrLf & " , ('CZ','Czech Republic')"
        sql = sql & vbCrLf & " , ('DK','Denmark')"
        sql = sql & vbCrLf & " , ('DJ','Djibouti')"
        sql = sql & vbCrLf & " , ('DM','Dominica')"
        sql = sql & vbCrLf & " , ('DO','Dominican Republic')"
        sql = sql & vbCrLf & " , ('EC','Ecuador')"
        sql = sql & vbCrLf & " , ('EG','Egypt')"
        sql = sql & vbCrLf & " , ('SV','El Salvador')"
        sql = sql & vbCrLf & " , ('GQ','Equatorial Guinea')"
        sql = sql & vbCrLf & " , ('ER','Eritrea')"
        sql = sql & vbCrLf & " , ('EE','Estonia')"
        sql = sql & vbCrLf & " , ('ET','Ethiopia')"
        sql = sql & vbCrLf & " , ('FK','Falkland Islands (Malvinas)')"
        sql = sql & vbCrLf & " , ('FO','Faroe Islands')"
        sql = sql & vbCrLf & " , ('FJ','Fiji')"
        sql = sql & vbCrLf & " , ('FI','Finland')"
        sql = sql & vbCrLf & " , ('FR','France')"
        sql = sql & vbCrLf & " , ('GF','French Guiana')"
        sql = sql & vbCrLf & " , ('PF','French Polynesia')"
        sql = sql & vbCrLf & " , ('TF','French Southern Territories')"
        sql = sql & vbCrLf & " , ('GA','Gabon')"
        sql = sql & vbCrLf & " , ('GM','Gambia')"
        sql = sql & vbCrLf & " , ('GE','Georgia')"
        sql = sql & vbCrLf & " , ('DE','Germany')"
        sql = sql & vbCrLf & " , ('GH','Ghana')"
        sql = sql & vbCrLf & " , ('GI','Gibraltar')"
        sql = sql & vbCrLf & " , ('GR','Greece')"
        sql = sql & vbCrLf & " , ('GL','Greenland')"
        sql = sql & vbCrLf & " , ('GD','Grenada')"
        sql = sql & vbCrLf & " , ('GP','Guadeloupe')"
        sql = sql & vbCrLf & " , ('GU','Guam')"
        sql = sql & vbCrLf & " , ('GT','Guatemala')"
        sql = sql & vbCrLf & " , ('GG','Guernsey')"
        sql = sql & vbCrLf & " , ('GN','Guinea')"
        sql = sql & vbCrLf & " , ('GW','Guinea-Bissau')"
        sql = sql & vbCrLf & " , ('GY','Guyana')"
        sql = sql & vbCrLf & " , ('HT','Haiti')"
        sql = sql & vbCrLf & " , ('HM','Heard Island and McDonald Islands')"
        sql = sql & vbCrLf & " , ('VA','Holy See (Vatican City State)')"
        sql = sql & vbCrLf & " , ('HN','Honduras')"
        sql = sql & vbCrLf & " , ('HK','Hong Kong')"
        sql = sql & vbCrLf & " , ('HU','Hungary')"
        sql = sql & vbCrLf & " , ('IS','Iceland')"
        sql = sql & vbCrLf & " , ('IN','India')"
        sql = sql & vbCrLf & " , ('ID','Indonesia')"
        sql = sql & vbCrLf & " , ('IR','Iran,  Islamic Republic of')"
        sql = sql & vbCrLf & " , ('IQ','Iraq')"
        sql = sql & vbCrLf & " , ('IE','Ireland')"
        sql = sql & vbCrLf & " , ('IM','Isle of Man')"
        sql = sql & vbCrLf & " , ('IL','Israel')"
        sql = sql & vbCrLf & " , ('IT','Italy')"
        sql = sql & vbCrLf & " , ('JM','Jamaica')"
        sql = sql & vbCrLf & " , ('JP','Japan')"
        sql = sql & vbCrLf & " , ('JE','Jersey')"
        sql = sql & vbCrLf & " , ('JO','Jordan')"
        sql = sql & vbCrLf & " , ('KZ','Kazakhstan')"
        sql = sql & vbCrLf & " , ('KE','Kenya')"
        sql = sql & vbCrLf & " , ('KI','Kiribati')"
        sql = sql & vbCrLf & " , ('KP','Korea,  Democratic People`s Republic of')"
        sql = sql & vbCrLf & " , ('KR','Korea,  Republic of')"
        sql = sql & vbCrLf & " , ('KW','Kuwait')"
        sql = sql & vbCrLf & " , ('KG','Kyrgyzstan')"
        sql = sql & vbCrLf & " , ('LA','Lao People`s Democratic Republic')"
        sql = sql & vbCrLf & " , ('LV','Latvia')"
        sql = sql & vbCrLf & " , ('LB','Lebanon')"
        sql = sql & vbCrLf & " , ('LS','Lesotho')"
        sql = sql & vbCrLf & " , ('LR','Liberia')"
        sql = sql & vbCrLf & " , ('LY','Libya')"
        sql = sql & vbCrLf & " , ('LI','Liechtenstein')"
        sql = sql & vbCrLf & " , ('LT','Lithuania')"
        sql = sql & vbCrLf & " , ('LU','Luxembourg')"
        sql = sql & vbCrLf & " , ('MO','Macao')"
        sql = sql & vbCrLf & " , ('MK','Macedonia  the Former Yugoslav Republic of')"
        sql = sql & vbCrLf & " , ('MG','Madagascar')"
        sql = sql & vbCrLf & " , ('MW','Malawi')"
        sql = sql & vbCrLf & " , ('MY','Malaysia')"
        sql = sql & vbCrLf & " , ('MV','Maldives')"
        sql = sql & vbCrLf & " , ('ML','Mali')"
        sql = sql & vbCrLf & " , ('MT','Malta')"
        sql = sql & vbCrLf & " , ('MH','Marshall Islands')"
        sql = sql & vbCrLf & " , ('MQ','Martinique')"
        sql = sql & vbCrLf & " , ('MR','Mauritania')"
        sql = sql & vbCrLf & " , ('MU','Mauritius')"
        sql = sql & vbCrLf & " , ('YT','Mayotte')"
        sql = sql & vbCrLf & " , ('MX','Mexico')"
        sql = sql & vbCrLf & " , ('FM','Micronesia,  Federated States of')"
        sql = sql & vbCrLf & " , ('MD','Moldova,  Republic of')"
        sql = sql & vbCrLf & " , ('MC','Monaco')"
        sql = sql & vbCrLf & " , ('MN','Mongolia')"
        sql = sql & vbCrLf & " , ('ME','Montenegro')"
        sql = sql & vbCrLf & " , ('MS','Montserrat')"
        sql = sql & vbCrLf & " , ('MA','Morocco')"
        sql = sql & vbCrLf & " , ('MZ','Mozambique')"
        sql = sql & vbCrLf & " , ('MM','Myanmar')"
        sql = sql & vbCrLf & " , ('NA','Namibia')"
        sql = sql & vbCrLf & " , ('NR','Nauru')"
        sql = sql & vbCrLf & " , ('NP','Nepal')"
        sql = sql & vbCrLf & " , ('NL','Netherlands')"
        sql = sql & vbCrLf & " , ('NC','New Caledonia')"
        sql = sql & vbCrLf & " , ('NZ','New Zealand')"
        sql = sql & vbCrLf & " , ('NI','Nicaragua')"
        sql = sql & vbCrLf & " , ('NE','Niger')"
        sql = sql & vbCrLf & " , ('NG','Nigeria')"
        sql = sql & vbCrLf & " , ('NU','Niue')"
        sql = sql & vbCrLf & " , ('NF','Norfolk Island')"
        sql = sql & vbCrLf & " , ('MP','Northern Mariana Islands')"
        sql = sql & vbCrLf & " , ('NO','Norway')"
        sql = sql & vbCrLf & " , ('OM','Oman')"
        sql = sql & vbCrLf & " , ('PK','Pakistan')"
        sql = sql & vbCrLf & " , ('PW','Palau')"
        sql = sql & vbCrLf & " , ('PS','Palestine,  State of')"
        sql = sql & vbCrLf & " , ('PA','Panama')"
        sql = sql & vbCrLf & " , ('PG','Papua New Guinea')"
        sql = sql & vbCrLf & " , ('PY','Paraguay')"
        sql = sql & vbCrLf & " , ('PE','Peru')"
        sql = sql & vbCrLf & " , ('PH','Philippines')"
        sql = sql & vbCrLf & " , ('PN','Pitcairn')"
        sql = sql & vbCrLf & " , ('PL','Poland')"
        sql = sql & vbCrLf & " , ('PT','Portugal')"
        sql = sql & vbCrLf & " , ('PR','Puerto Rico')"
        sql = sql & vbCrLf & " , ('QA','Qatar')"
        sql = sql & vbCrLf & " , ('RE','Reunion')"
        sql = sql & vbCrLf & " , ('RO','Romania')"
        sql = sql & vbCrLf & " , ('RU','Russian Federation')"
        sql = sql & vbCrLf & " , ('RW','Rwanda')"
        sql = sql & vbCrLf & " , ('BL','Saint Barthélemy')"
        sql = sql & vbCrLf & " , ('SH','Saint Helena,  Ascension and Tristan da Cunha')"
        sql = sql & vbCrLf & " , ('KN','Saint Kitts and Nevis')"
        sql = sql & vbCrLf & " , ('LC','Saint Lucia')"
        sql = sql & vbCrLf & " , ('MF','Saint Martin (French part)')"
        sql = sql & vbCrLf & " , ('PM','Saint Pierre and Miquelon')"
        sql = sql & vbCrLf & " , ('VC','Saint Vincent and the Grenadines')"
        sql = sql & vbCrLf & " , ('WS','Samoa')"
        sql = sql & vbCrLf & " , ('SM','San Marino')"
        sql = sql & vbCrLf & " , ('ST','Sao Tome and Principe')"
        sql = sql & vbCrLf & " , ('SA','Saudi Arabia')"
        sql = sql & vbCrLf & " , ('SN','Senegal')"
        sql = sql & vbCrLf & " , ('RS','Serbia')"
        sql = sql & vbCrLf & " , ('SC','Seychelles')"
        sql = sql & vbCrLf & " , ('SL','Sierra Leone')"
        sql = sql & vbCrLf & " , ('SG','Singapore')"
        sql = sql & vbCrLf & " , ('SX','Sint Maarten (Dutch part)')"
        sql = sql & vbCrLf & " , ('SK','Slovakia')"
        sql = sql & vbCrLf & " , ('SI','Slovenia')"
        sql = sql & vbCrLf & " , ('SB','Solomon Islands')"
        sql = sql & vbCrLf & " , ('SO','Somalia')"
        sql = sql & vbCrLf & " , ('ZA','South Africa')"
        sql = sql & vbCrLf & " , ('GS','South Georgia and the South Sandwich Islands')"
        sql = sql & vbCrLf & " , ('SS','South Sudan')"
        sql = sql & vbCrLf & " , ('ES','Spain')"
        sql = sql & vbCrLf & " , ('LK','Sri Lanka')"
        sql = sql & vbCrLf & " , ('SD','Sudan')"
        sql = sql & vbCrLf & " , ('SR','Suriname')"
        sql = sql & vbCrLf & " , ('SJ','Svalbard and Jan Mayen')"
        sql = sql & vbCrLf & " , ('SZ','Swaziland')"
        sql = sql & vbCrLf & " , ('SE','Sweden')"
        sql = sql & vbCrLf & " , ('CH','Switzerland')"
        sql = sql & vbCrLf & " , ('SY','Syrian Arab Republic')"
        sql = sql & vbCrLf & " , ('TW','Taiwan,  Province of China')"
        sql = sql & vbCrLf & " , ('TJ','Tajikistan')"
        sql = sql & vbCrLf & " , ('TZ','Tanzania,  United Republic of')"
        sql = sql & vbCrLf & " , ('TH','Thailand')"
        sql = sql & vbCrLf & " , ('TL','Timor-Leste')"
        sql = sql & vbCrLf & " , ('TG','Togo')"
        sql = sql & vbCrLf & " , ('TK','Tokelau')"
        sql = sql & vbCrLf & " , ('TO','Tonga')"
        sql = sql & vbCrLf & " , ('TT','Trinidad and Tobago')"
        sql = sql & vbCrLf & " , ('TN','Tunisia')"
        sql = sql & vbCrLf & " , ('TR','Turkey')"
        sql = sql & vbCrLf & " , ('TM','Turkmenistan')"
        sql = sql & vbCrLf & " , ('TC','Turks and Caicos Islands')"
        sql = sql & vbCrLf & " , ('TV','Tuvalu')"
        sql = sql & vbCrLf & " , ('UG','Uganda')"
        sql = sql & vbCrLf & " , ('UA','Ukraine')"
        sql = sql & vbCrLf & " , ('AE','United Arab Emirates')"
        sql = sql & vbCrLf & " , ('GB','United Kingdom')"
        sql = sql & vbCrLf & " , ('US','United States')"
        sql = sql & vbCrLf & " , ('UM','United States Minor Outlying Islands')"
        sql = sql & vbCrLf & " , ('UY','Uruguay')"
        sql = sql & vbCrLf & " , ('UZ','Uzbekistan')"
        sql = sql & vbCrLf & " , ('VU','Vanuatu')"
        sql = sql & vbCrLf & " , ('VE','Venezuela,  Bolivarian Republic of')"
        sql = sql & vbCrLf & " , ('VN','Viet Nam')"
        sql = sql & vbCrLf & " , ('VG','Virgin Islands  British')"
        sql = sql & vbCrLf & " , ('VI','Virgin Islands,  U.S.')"
        sql = sql & vbCrLf & " , ('WF','Wallis and Futuna')"
        sql = sql & vbCrLf & " , ('EH','Western Sahara')"
        sql = sql & vbCrLf & " , ('YE','Yemen')"
        sql = sql & vbCrLf & " , ('ZM','Zambia')"
        ' The last tuple has no trailing comma, so a row appended after it must take the leading "
        ' , " form.
        sql = sql & vbCrLf & " , ('ZW','Zimbabwe')"


        ' One Execute sends all 249 tuples as a single statement, so either every row is inserted
        ' or none is, for example when one value is too long for its column. The count is within
        ' the 1000-row limit T-SQL places on a single VALUES list.
        cn.Execute(sql)

        ' Returns before the label so that the normal path never runs the handler code below.
        Exit Sub
errori:
        ' Receives the full text of the statement that failed, because sql still holds it when the
        ' error is raised.
        SalvaInTxtComando(sql)
        ' Resume Next restarts at the statement after the one that failed. After a failed Execute
        ' that is Exit Sub, so the method returns normally and the caller sees no error.
        Resume Next

    End Sub

#End Region

#Region "Tabella Regime Fiscale"


    ''' <summary>
    ''' Inserts 18 fiscal regime rows into FE_RegimeFiscale with one statement; the codes go RF01,
    ''' RF02, then RF04 to RF19. The table is not emptied first, so each successful call appends
    ''' another copy of the list.
    ''' </summary>
    Public Sub CaricaFE_RegimeFiscale()

        On Error GoTo errori

        ' Columns are listed as Nome then Code, the reverse of FE_Stati, so each tuple puts the
        ' description first and the RF code second.
        sql = "INSERT INTO FE_RegimeFiscale ("
        sql = sql & vbCrLf & "  Nome "
        sql = sql & vbCrLf & " , Code"
        sql = sql & vbCrLf & ") VALUES "
        sql = sql & vbCrLf & "  ('Ordinario','RF01')"
        ' Several descriptions end with a space before the closing quote, and that space is part
        ' of the literal sent to the database.
        sql = sql & vbCrLf & " , ('Contribuenti minimi (art.1, c.96-117, L. 244/07) ','RF02')"
        sql = sql & vbCrLf & " , ('Agricoltura e attività connesse e pesca (artt.34 e 34-bis, DPR 633/72) ','RF04')"
        sql = sql & vbCrLf & " , ('Vendita sali e tabacchi (art.74, c.1, DPR. 633/72) ','RF05')"
        sql = sql & vbCrLf & " , ('Commercio fiammiferi (art.74, c.1, DPR  633/72) ','RF06')"
        sql = sql & vbCrLf & " , ('Editoria (art.74, c.1, DPR  633/72)','RF07')"
        sql = sql & vbCrLf & " , ('Gestione servizi telefonia pubblica (art.74, c.1, DPR 633/72) ','RF08')"
        sql = sql & vbCrLf & " , ('Rivendita documenti di trasporto pubblico e di sosta (art.74, c.1, DPR  633/72) ','RF09')"
        sql = sql & vbCrLf & " , ('Intrattenimenti, giochi e altre attività di cui alla tariffa allegata al DPR 640/72 (art.74, c.6, DPR 633/72) ','RF10')"
        sql = sql & vbCrLf & " , ('Agenzie viaggi e turismo (art.74-ter, DPR 633/72) ','RF11')"
        sql = sql & vbCrLf & " , ('Agriturismo (art.5, c.2, L. 413/91) ','RF12')"
        sql = sql & vbCrLf & " , ('Vendite a domicilio (art.25-bis, c.6, DPR  600/73) ','RF13')"
        ' d`arte and all`asta use backticks for the same quoting reason as in FE_Stati.
        sql = sql & vbCrLf & " , ('Rivendita beni usati, oggetti d`arte, d`antiquariato o da collezione (art.36, DL 41/95) ','RF14')"
        sql = sql & vbCrLf & " , ('Agenzie di vendite all`asta di oggetti d`arte, antiquariato o da collezione (art.40-bis, DL 41/95) ','RF15')"
        sql = sql & vbCrLf & " , ('IVA per cassa P.A. (art.6, c.5, DPR 633/72) ','RF16')"
        sql = sql & vbCrLf & " , ('IVA per cassa (art. 32-bis, DL 83/2012) ','RF17')"
        sql = sql & vbCrLf & " , ('Altro','RF18')"
        sql = sql & vbCrLf & " , ('Regime forfettario (art.1, c.54-89, L. 190/2014)','RF19')"

        ' All 18 rows travel in one statement. A failure anywhere stores none of them and sends
        ' this text to SalvaInTxtComando.
        cn.Execute(sql)

        Exit Sub
errori:
        SalvaInTxtComando(sql)
        ' As in CaricaFE_Stati, resuming after a failed Execute lands on Exit Sub, so the error
        ' stops here.
        Resume Next

    End Sub
#End Region

#Region "Tabella Tipo Doc"

    ''' <summary>
    ''' Inserts 23 document type rows into FE_TipoDoc. Each row has a TD code, a description and
    ''' three 0/1 flag columns. Like the two methods above, it appends without emptying the table.
    ''' </summary>
    Public Sub CaricaFE_TipoDoc()

        On Error GoTo errori

        sql = "INSERT INTO FE_TipoDoc ("
        sql = sql & vbCrLf & "  Codice"
        sql = sql & vbCrLf & " , Descrizione "
        ' FE, FES and Esterometro take the third, fourth and fifth values of each tuple. These
        ' values are written as bare 0 or 1 numbers, not as quoted strings.
        sql = sql & vbCrLf & " , FE  "
        sql = sql & vbCrLf & " , FES  "
        sql = sql & vbCrLf & " , Esterometro  "
        sql = sql & vbCrLf & ") VALUES "
        ' Worked example: TD01 carries FE=1, FES=0, Esterometro=1, so it is flagged in two
        ' columns, while TD02 carries FE alone.
        sql = sql & vbCrLf & "   ('TD01','Fattura',1,0,1)"
        sql = sql & vbCrLf & " , ('TD02','acconto/anticipo su fattura',1,0,0)"
        sql = sql & vbCrLf & " , ('TD03','acconto/anticipo su parcella',1,0,0)"
        sql = sql & vbCrLf & " , ('TD04','nota di credito',1,0,1)"
        sql = sql & vbCrLf & " , ('TD05','nota di debito',1,0,1)"
        sql = sql & vbCrLf & " , ('TD06','Parcella',1,0,0)"
        ' TD07 to TD09 are the only rows with FES=1, and each of them has FE=0 and Esterometro=0.
        sql = sql & vbCrLf & " , ('TD07','fattura semplificata',0,1,0)"
        sql = sql & vbCrLf & " , ('TD08','nota di credito semplificata',0,1,0)"
        sql = sql & vbCrLf & " , ('TD09','nota di debito semplificata',0,1,0)"
        ' TD10 to TD12 set only Esterometro. With TD01, TD04 and TD05, they are the six rows where
        ' that flag is 1.
        sql = sql & vbCrLf & " , ('TD10','fattura di acquisto intracomunitario beni',0,0,1)"
        sql = sql & vbCrLf & " , ('TD11','fattura di acquisto intracomunitario servizi',0,0,1)"
        sql = sql & vbCrLf & " , ('TD12','documento riepilogativo (art. 6, d.P.R. 695/1996)',0,0,1)"
        ' Codes jump from TD12 to TD16, and every row from TD16 through TD26 sets FE alone.
        sql = sql & vbCrLf & " , ('TD16','integrazione fattura reverse charge interno',1,0,0)"
        ' dall`estero keeps the backtick in place of an apostrophe so the literal stays closed
        ' only at its final quote.
        sql = sql & vbCrLf & " , ('TD17','integrazione/autofattura per acquisto servizi dall`estero',1,0,0)"
        sql = sql & vbCrLf & " , ('TD18','integrazione per acquisto di beni intracomunitari',1,0,0)"
        sql = sql & vbCrLf & " , ('TD19','integrazione/autofattura per acquisto di beni ex art. 17 c.2 D PR 633/72',1,0,0)"
        ' This is the longest description in the list. If Descrizione cannot hold it, the whole
        ' INSERT fails and no FE_TipoDoc row is stored.
        sql = sql & vbCrLf & " , ('TD20','autofattura per regolarizzazione e integrazione delle fatture (ex art. 6 c.8 e 9 bis d.lgs. 471/97 o art. 46 c.5 d.l. 331/93)',1,0,0)"
        sql = sql & vbCrLf & " , ('TD21','autofattura per splafonamento',1,0,0)"
        sql = sql & vbCrLf & " , ('TD22','estrazione beni da Deposito IVA',1,0,0)"
        sql = sql & vbCrLf & " , ('TD23','estrazione beni da Deposito IVA con versamento dell`IVA',1,0,0)"
        sql = sql & vbCrLf & " , ('TD24','fattura differita di cui all`art. 21, comma 4, terzo periodo lett. a) DPR 633/72',1,0,0)"
        sql = sql & vbCrLf & " , ('TD25','fattura differita di cui all`art. 21, comma 4, terzo periodo lett. b) DPR 633/72',1,0,0)"
        sql = sql & vbCrLf & " , ('TD26','cessione di beni ammortizzabili e per passaggi interni (ex art. 36 d.P.R. 633/72)',1,0,0)"

        ' Sends the 23-row statement in one call, so a failure leaves none of these rows inserted.
        cn.Execute(sql)

        Exit Sub
errori:
        ' Logs the INSERT text that failed. Resume Next then reaches Exit Sub, so the caller is
        ' not told about the error.
        SalvaInTxtComando(sql)
        Resume Next

    End Sub


#End Region

#Region "Codici Iva "

    ''' <summary>
    ''' Replaces the contents of FE_Traiva with 21 VAT nature codes, N1 to N7 including dotted
    ''' sub-codes. It first deletes every row, then inserts the list in one statement. Unlike the
    ''' other methods, calling it again does not pile up copies.
    ''' </summary>
    Public Sub CaricaFE_Traiva()

        On Error GoTo errori

        ' DELETE with no WHERE clause removes every row. It runs as its own Execute, and no
        ' transaction is opened around it and the INSERT, so a failed INSERT leaves the table
        ' empty.
        sql = "DELETE FROM  FE_Traiva"
        ' If this Execute fails, the handler logs the DELETE text. Resume Next then continues with
        ' building the INSERT, so the insert is still tried on top of the old rows.
        cn.Execute(sql)

        ' Columns are Descrizione then Codice, so the code is the second value of each tuple.
        sql = "INSERT INTO FE_Traiva ("
        sql = sql & vbCrLf & " Descrizione "
        sql = sql & vbCrLf & " , Codice "
        sql = sql & vbCrLf & ") VALUES "
        sql = sql & vbCrLf & "  ('escluse ex art.15 del DPR 633/72','N1')"
        ' Codes such as N2.1 are quoted strings in which the dot is part of the code value.
        sql = sql & vbCrLf & " , ('non soggette ad IVA ai sensi degli artt. Da 7 a 7-septies del DPR 633/72','N2.1')"
        ' The dash in these descriptions is an en dash, a different character from the ASCII
        ' hyphen. A search typed with "-" will not match it.
        sql = sql & vbCrLf & " , ('non soggette – altri casi','N2.2')"
        sql = sql & vbCrLf & " , ('non imponibili – esportazioni','N3.1')"
        sql = sql & vbCrLf & " , ('non imponibili – cessioni intracomunitarie','N3.2')"
        sql = sql & vbCrLf & " , ('non imponibili – cessioni verso San Marino','N3.3')"
        ' The apostrophe here is the typographic ’, which does not end a T-SQL literal, so unlike
        ' the backticks elsewhere it needs no substitute. An ASCII ' in its place would break the
        ' statement.
        sql = sql & vbCrLf & " , ('non imponibili – operazioni assimilate alle cessioni all’esportazione','N3.4')"
        sql = sql & vbCrLf & " , ('non imponibili – a seguito di dichiarazioni d’intento','N3.5')"
        sql = sql & vbCrLf & " , ('non imponibili – altre operazioni che non concorrono alla formazione del plafond','N3.6')"
        sql = sql & vbCrLf & " , ('esenti','N4')"
        sql = sql & vbCrLf & " , ('regime del margine / IVA non esposta in fattura','N5')"
        sql = sql & vbCrLf & " , ('inversione contabile – cessione di rottami e altri materiali di recupero','N6.1')"
        ' The double space after "argento" is stored as part of the description.
        sql = sql & vbCrLf & " , ('inversione contabile – cessione di oro e argento  legge 7/2000 nonché di oreficeria usata ad OPO','N6.2')"
        sql = sql & vbCrLf & " , ('inversione contabile – subappalto nel settore edile','N6.3')"
        sql = sql & vbCrLf & " , ('inversione contabile – cessione di fabbricati','N6.4')"
        sql = sql & vbCrLf & " , ('inversione contabile – cessione di telefoni cellulari','N6.5')"
        sql = sql & vbCrLf & " , ('inversione contabile – cessione di prodotti elettronici','N6.6')"
        sql = sql & vbCrLf & " , ('inversione contabile – prestazioni comparto edile e settori connessi','N6.7')"
        sql = sql & vbCrLf & " , ('inversione contabile – operazioni settore energetico','N6.8')"
        sql = sql & vbCrLf & " , ('inversione contabile – altri casi','N6.9')"
        ' N7 is the last tuple and takes no trailing comma, so a code appended after it needs the
        ' leading " , " form.
        sql = sql & vbCrLf & " , ('IVA assolta in altro stato UE ( ex art. 7-sexies lett. f, g, art. 74-sexies DPR 633/72)','N7')"

        ' Runs the 21-row insert as one statement. On failure nothing new is stored, and because
        ' of the DELETE above, FE_Traiva is left empty.
        cn.Execute(sql)

        Exit Sub
errori:
        SalvaInTxtComando(sql)
        ' Resume Next sends a failed INSERT to Exit Sub and a failed DELETE to the INSERT build.
        ' Either way the error never reaches the caller.
        Resume Next

    End Sub

#End Region

End Module
