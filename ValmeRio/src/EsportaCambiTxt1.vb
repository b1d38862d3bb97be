''' <summary>
''' Exports the exchange-rate tables to semicolon-separated text files, one file per table, in a
''' folder the caller names. Each method follows the same steps: it creates the file with a
''' StreamWriter and writes a header line. It then opens the table on cn through the recordset
''' rrcd1, sorted by start date, writes one line per row, and closes the recordset and the writer.
''' All the methods share rrcd1, objStreamWriter and sql, so they must run one after another. Each
''' leaves rrcd1 closed, because ADO will not open a recordset that is already open.
''' </summary>
Module EsportaCambiTxt1
    ''' <summary>
    ''' NomeFolder is joined straight to the file name, so it must end with a path separator;
    ''' otherwise the name is glued onto the folder's last segment. The StreamWriter overwrites any
    ''' existing file of that name.
    ''' </summary>
    Public Sub EsportaInfoEuroTxt(ByRef NomeFolder As String)
        objStreamWriter = New System.IO.StreamWriter(NomeFolder & "CambiInforEuro.txt")
        ' The doubled quotes put quote characters into the text, so the header line reads
        ' idAutoNumber";"IsoValuta";"Inizio";"Fine";"Tasso.
        sql = "idAutoNumber"";""IsoValuta"";""Inizio"";""Fine"";""Tasso"
        objStreamWriter.WriteLine(sql)
        ' Ordering by Inizio and then IsoValuta writes the rates in date order, with the
        ' currencies that share a start date ordered by their code.
        rrcd1.Open("select * from cambiinfoeuro order by inizio,isoValuta", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        Do While Not rrcd1.EOF
            sql = ""

            ' Each value after the first is preceded by ";", so a row is one line, as the header is
            ' and as the importers of ImportaTabelleCambi read it.
            sql = rrcd1.Fields("IdAutonumber").Value
            sql = sql & ";"
            sql = sql & rrcd1.Fields("IsoValuta").Value
            sql = sql & ";"
            ' Dates and the rate become text through VB's default conversion, so their format
            ' follows the machine's regional settings.
            sql = sql & rrcd1.Fields("Inizio").Value
            sql = sql & ";"
            sql = sql & rrcd1.Fields("Fine").Value
            sql = sql & ";"
            sql = sql & rrcd1.Fields("Tasso").Value
            objStreamWriter.WriteLine(sql)
            rrcd1.MoveNext()
        Loop
        ' The recordset is closed first so that rrcd1 is free for the next export. Closing the
        ' writer flushes its buffered lines to the file.
        rrcd1.Close()
        objStreamWriter.Close()
        Close_rrcd()
        Exit Sub
errtab1:
        Resume Next
    End Sub

    ''' <summary>
    ''' Follows the same steps and columns as EsportaInfoEuroTxt, reading cambiUIC into
    ''' CambiUIC.txt.
    ''' </summary>
    Public Sub EsportaUICTxt(ByRef NomeFolder As String)
        objStreamWriter = New System.IO.StreamWriter(NomeFolder & "CambiUIC.txt")
        sql = "idAutoNumber"";""IsoValuta"";""Inizio"";""Fine"";""Tasso"
        objStreamWriter.WriteLine(sql)
        rrcd1.Open("select * from cambiUIC order by inizio,isoValuta", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        Do While Not rrcd1.EOF
            sql = ""
            sql = rrcd1.Fields("IdAutonumber").Value
            sql = sql & ";"
            sql = sql & rrcd1.Fields("IsoValuta").Value
            sql = sql & ";"
            sql = sql & rrcd1.Fields("Inizio").Value
            sql = sql & ";"
            sql = sql & rrcd1.Fields("Fine").Value
            sql = sql & ";"
            sql = sql & rrcd1.Fields("Tasso").Value
            objStreamWriter.WriteLine(sql)
            rrcd1.MoveNext()
        Loop
        ' Closing rrcd1 here lets the next export open it again.
        rrcd1.Close()
        objStreamWriter.Close()

    End Sub

    ''' <summary>
    ''' Differs from the two exports above only in its key column, which is read from id and headed
    ''' ID.
    ''' </summary>
    Public Sub EsportaUNTxt(ByRef NomeFolder As String)
        objStreamWriter = New System.IO.StreamWriter(NomeFolder & "CambiUN.txt")
        sql = "ID"";""IsoValuta"";""Inizio"";""Fine"";""Tasso"
        objStreamWriter.WriteLine(sql)
        rrcd1.Open("select * from cambiUN order by inizio,isoValuta", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        Do While Not rrcd1.EOF
            sql = ""
            sql = rrcd1.Fields("id").Value
            sql = sql & ";"
            sql = sql & rrcd1.Fields("IsoValuta").Value
            sql = sql & ";"
            sql = sql & rrcd1.Fields("Inizio").Value
            sql = sql & ";"
            sql = sql & rrcd1.Fields("Fine").Value
            sql = sql & ";"
            sql = sql & rrcd1.Fields("Tasso").Value
            objStreamWriter.WriteLine(sql)
            rrcd1.MoveNext()
        Loop
        rrcd1.Close()
        objStreamWriter.Close()

    End Sub

    ''' <summary>
    ''' Writes Cambi.txt with seven columns. Unlike the header of the three exports above, this one
    ''' is plain names joined by ";" with no quote characters.
    ''' </summary>
    Public Sub EsportaCambiTxt(ByRef NomeFolder As String)
        objStreamWriter = New System.IO.StreamWriter(NomeFolder & "Cambi.txt")

        sql = ""
        sql = sql & "IdValuta"
        sql = sql & ";"
        sql = sql & "Inizio"
        sql = sql & ";"
        sql = sql & "Fine"
        sql = sql & ";"
        sql = sql & "Tasso"
        sql = sql & ";"
        sql = sql & "idprogetto"
        sql = sql & ";"
        sql = sql & "idsede"
        sql = sql & ";"
        sql = sql & "TassoCalcolato"
        objStreamWriter.WriteLine(sql)

        ' Rows come out by start date and then by IdValuta, the numeric key used here in place of
        ' an ISO code.
        rrcd1.Open("select * from cambi order by inizio,idValuta", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        Do While Not rrcd1.EOF
            sql = ""
            sql = sql & rrcd1.Fields("IdValuta").Value
            sql = sql & ";"
            sql = sql & rrcd1.Fields("Inizio").Value
            sql = sql & ";"
            sql = sql & rrcd1.Fields("Fine").Value
            sql = sql & ";"
            sql = sql & rrcd1.Fields("Tasso").Value
            sql = sql & ";"
            sql = sql & rrcd1.Fields("idprogetto").Value
            sql = sql & ";"
            sql = sql & rrcd1.Fields("idsede").Value
            sql = sql & ";"
            ' The row holds the same seven fields in the header's order, so a reader that picks
            ' columns by position lines them up with the header.
            sql = sql & rrcd1.Fields("TassoCalcolato").Value
            objStreamWriter.WriteLine(sql)
            rrcd1.MoveNext()
        Loop
        rrcd1.Close()
        objStreamWriter.Close()
        Exit Sub
errtab1:
        MsgBox(Err().Description)
        Resume Next
    End Sub

    ''' <summary>
    ''' Same seven columns and order as EsportaCambiTxt, read from cambiDiretti into
    ''' CambiDiretti.txt.
    ''' </summary>
    Public Sub EsportaCambiDirettiTxt(ByRef NomeFolder As String)
        objStreamWriter = New System.IO.StreamWriter(NomeFolder & "CambiDiretti.txt")

        sql = ""
        sql = sql & "IdValuta"
        sql = sql & ";"
        sql = sql & "Inizio"
        sql = sql & ";"
        sql = sql & "Fine"
        sql = sql & ";"
        sql = sql & "Tasso"
        sql = sql & ";"
        sql = sql & "idprogetto"
        sql = sql & ";"
        sql = sql & "idsede"
        sql = sql & ";"
        sql = sql & "TassoCalcolato"
        objStreamWriter.WriteLine(sql)

        rrcd1.Open("select * from cambiDiretti order by inizio,idValuta", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        Do While Not rrcd1.EOF
            sql = ""
            sql = sql & rrcd1.Fields("IdValuta").Value
            sql = sql & ";"
            sql = sql & rrcd1.Fields("Inizio").Value
            sql = sql & ";"
            sql = sql & rrcd1.Fields("Fine").Value
            sql = sql & ";"
            sql = sql & rrcd1.Fields("Tasso").Value
            sql = sql & ";"
            sql = sql & rrcd1.Fields("idprogetto").Value
            sql = sql & ";"
            sql = sql & rrcd1.Fields("idsede").Value
            sql = sql & ";"
            sql = sql & rrcd1.Fields("TassoCalcolato").Value

            objStreamWriter.WriteLine(sql)
            rrcd1.MoveNext()
        Loop
        rrcd1.Close()
        objStreamWriter.Close()
        Exit Sub
errtab1:
        MsgBox(Err().Description)
        Resume Next
    End Sub

    ''' <summary>
    ''' Extends the seven-column layout of EsportaCambiTxt with IdValutaReport and Dividi, giving
    ''' nine fields per line.
    ''' </summary>
    Public Sub EsportaCambiFissiTxt(ByRef NomeFolder As String)
        objStreamWriter = New System.IO.StreamWriter(NomeFolder & "CambiFissi.txt")

        sql = ""
        sql = sql & "IdValuta"
        sql = sql & ";"
        sql = sql & "Inizio"
        sql = sql & ";"
        sql = sql & "Fine"
        sql = sql & ";"
        sql = sql & "Tasso"
        sql = sql & ";"
        sql = sql & "idprogetto"
        sql = sql & ";"
        sql = sql & "idsede"
        sql = sql & ";"
        sql = sql & "TassoCalcolato"
        sql = sql & ";"
        sql = sql & "IdValutaReport"
        sql = sql & ";"
        sql = sql & "Dividi"
        objStreamWriter.WriteLine(sql)

        rrcd1.Open("select * from cambiFissi order by inizio,idValuta", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        Do While Not rrcd1.EOF
            sql = ""
            sql = sql & rrcd1.Fields("IdValuta").Value
            sql = sql & ";"
            sql = sql & rrcd1.Fields("Inizio").Value
            sql = sql & ";"
            sql = sql & rrcd1.Fields("Fine").Value
            sql = sql & ";"
            sql = sql & rrcd1.Fields("Tasso").Value
            sql = sql & ";"
            sql = sql & rrcd1.Fields("idprogetto").Value
            sql = sql & ";"
            sql = sql & rrcd1.Fields("idsede").Value
            sql = sql & ";"
            sql = sql & rrcd1.Fields("TassoCalcolato").Value
            sql = sql & ";"
            ' The two extra fields come last, after TassoCalcolato, in both the header and the
            ' rows, so the first seven positions match the other two files.
            sql = sql & rrcd1.Fields("IdValutaReport").Value
            sql = sql & ";"
            sql = sql & rrcd1.Fields("Dividi").Value
            objStreamWriter.WriteLine(sql)
            rrcd1.MoveNext()
        Loop
        ' As in the other exports, closing rrcd1 lets the next export open it again.
        rrcd1.Close()
        objStreamWriter.Close()
        Exit Sub
errtab1:
        MsgBox(Err().Description)
        Resume Next
    End Sub
End Module
