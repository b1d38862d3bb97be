' Builds and runs one INSERT ... SELECT statement per table, copying rows from the database named
' in Nome_Db into the database each Sub receives as Nome_Database. Each Sub empties the shared
' Ssql and appends the target column list, then an identical source column list. Some Subs add a
' WHERE EXISTS that keeps only rows whose parent key is already present in the target database,
' and the finished text goes to CreaEseguiSpExport. Because those filters read target tables, call
' order matters: Contatti before ClientiCrediti and FornitoriDebiti, ClientiCrediti before the
' tables filtered on it, and ClientiImpegniProgettiTesta before ClientiImpegniProgetti and
' ClientiImpegniSpesi. Each Sub shows any error in a message box and resumes, so a failing table
' does not stop the caller.
Partial Module ExpTabelle1_14
    ''' <summary>
    ''' Copies ClientiCrediti rows from Nome_Db into Nome_Database, keeping only rows whose
    ''' IDFornitore already matches an IDContatto in the target Contatti table. Contatti in the
    ''' target must therefore be filled before this is called, or no rows are copied.
    ''' </summary>
    Public Sub Export_ClientiCrediti(ByRef Nome_Database As String, ByRef C_Sede As Double)

        ' From here any runtime error jumps to errExport_ClientiCrediti at the end instead of
        ' propagating to the caller.
        On Error GoTo errExport_ClientiCrediti
        Err.Clear()

        ' Ssql is not local: every Sub here writes into it, so it is emptied first; otherwise this
        ' statement would be appended to whatever the previous export built.
        Ssql = ""

        ' Each closing bracket in the database name is doubled so the name stays one delimited
        ' identifier; a database called a]b is written as [a]]b]. Every piece starts with vbCrLf,
        ' which SQL Server reads as whitespace.
        Ssql = Ssql & vbCrLf & "INSERT INTO [" & Replace(Nome_Database, "]", "]]") & "].[dbo].[ClientiCrediti] ("
        ' Columns are matched by position, not by name, so this list and the Select list below
        ' must hold the same columns in the same order; a new column must be added to both.
        Ssql = Ssql & vbCrLf & "IDFornitore" _
                & vbCrLf & " ,DataEmissione" _
                & vbCrLf & " ,ImportoDebito" _
                & vbCrLf & " ,Descrizione" _
                & vbCrLf & " ,IdPagamento" _
                & vbCrLf & " ,IDBanca" _
                & vbCrLf & " ,idProgettoRendiconto" _
                & vbCrLf & " ,idTransazione" _
                & vbCrLf & " ,idsede" _
                & vbCrLf & " ,DataRegistrazione" _
                & vbCrLf & " ,numerofattura" _
                & vbCrLf & " ,riba" _
                & vbCrLf & " ,Presentata" _
                & vbCrLf & " ,Bloccata" _
                & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " Select "
        Ssql = Ssql & vbCrLf & "IDFornitore" _
                & vbCrLf & " ,DataEmissione" _
                & vbCrLf & " ,ImportoDebito" _
                & vbCrLf & " ,Descrizione" _
                & vbCrLf & " ,IdPagamento" _
                & vbCrLf & " ,IDBanca" _
                & vbCrLf & " ,idProgettoRendiconto" _
                & vbCrLf & " ,idTransazione" _
                & vbCrLf & " ,idsede" _
                & vbCrLf & " ,DataRegistrazione" _
                & vbCrLf & " ,numerofattura" _
                & vbCrLf & " ,riba" _
                & vbCrLf & " ,Presentata" _
                & vbCrLf & " ,Bloccata"

        ' Source is the same table in the database named by Nome_Db, escaped the same way, so
        ' Nome_Db must hold the source name before the call.
        Ssql = Ssql & vbCrLf & " from [" & Replace(Nome_Db, "]", "]]") & "].[dbo].[ClientiCrediti]"
        Ssql = Ssql & vbCrLf & " where "
        ' EXISTS only tests whether the subquery returns a row, so the column it selects is never
        ' used as a value.
        Ssql = Ssql & vbCrLf & " Exists ( Select IDFornitore  "
        ' The lookup runs against the target database, so the filter depends on what has already
        ' been exported there, not on the source's Contatti.
        Ssql = Ssql & vbCrLf & " from [" & Replace(Nome_Database, "]", "]]") & "].[dbo].[Contatti]"
        Ssql = Ssql & vbCrLf & " where "
        ' The outer row is referenced by its three-part name, which correlates the subquery. With
        ' Nome_Database Dest and Nome_Db Src the clause reads where Exists (Select IDFornitore
        ' from [Dest].[dbo].[Contatti] where IDContatto =
        ' [Src].[dbo].[ClientiCrediti].IDFornitore); a credit whose supplier is absent in Dest is
        ' left out.
        Ssql = Ssql & vbCrLf & " IDContatto = [" & Replace(Nome_Db, "]", "]]") & "].[dbo].[ClientiCrediti].IDFornitore"
        Ssql = Ssql & vbCrLf & ")"

        ' Nothing checks for rows already in the target, so a second call inserts the same source
        ' rows again unless target constraints reject them.
        CreaEseguiSpExport(Ssql)

        ' Keeps the normal path from running into the handler below.
        Exit Sub
errExport_ClientiCrediti:
        ' Resume Next continues at the statement after the one that failed; if CreaEseguiSpExport
        ' raised, that is Exit Sub, so the caller gets no exception and only the message box shows
        ' the failure.
        MsgBox(Err.Description)
        Resume Next

    End Sub
    ''' <summary>
    ''' Copies every ClientiAnticipoFatture row from Nome_Db to Nome_Database with no filter, so it
    ''' does not depend on any other table being exported first.
    ''' </summary>
    Public Sub Export_ClientiAnticipoFatture(ByRef Nome_Database As String, ByRef C_Sede As Double)

        On Error GoTo errExport_ClientiAnticipoFatture
        Err.Clear()

        Ssql = ""

        Ssql = Ssql & vbCrLf & "INSERT INTO [" & Replace(Nome_Database, "]", "]]") & "].[dbo].[ClientiAnticipoFatture] ("
        ' This nineteen-column list matches, name for name and in order, the one
        ' Export_ClientiRiba uses; only the table and the filter differ.
        Ssql = Ssql & vbCrLf & "IdScadenziario" _
                & vbCrLf & " ,IdFornitore" _
                & vbCrLf & " ,NumeroFattura" _
                & vbCrLf & " ,DataFattura" _
                & vbCrLf & " ,NRrate" _
                & vbCrLf & " ,RataNr" _
                & vbCrLf & " ,DataEmissione" _
                & vbCrLf & " ,DataPresentazione" _
                & vbCrLf & " ,DataScadenza" _
                & vbCrLf & " ,ImportoPagamento" _
                & vbCrLf & " ,IDBanca" _
                & vbCrLf & " ,Abi" _
                & vbCrLf & " ,Cab" _
                & vbCrLf & " ,idTransazione" _
                & vbCrLf & " ,Pagato" _
                & vbCrLf & " ,Presentata" _
                & vbCrLf & " ,Note" _
                & vbCrLf & " ,NumeroRiba" _
                & vbCrLf & " ,Emetti" _
                & vbCrLf & " )"

        Ssql = Ssql & vbCrLf & " Select "
        Ssql = Ssql & vbCrLf & "IdScadenziario" _
                & vbCrLf & " ,IdFornitore" _
                & vbCrLf & " ,NumeroFattura" _
                & vbCrLf & " ,DataFattura" _
                & vbCrLf & " ,NRrate" _
                & vbCrLf & " ,RataNr" _
                & vbCrLf & " ,DataEmissione" _
                & vbCrLf & " ,DataPresentazione" _
                & vbCrLf & " ,DataScadenza" _
                & vbCrLf & " ,ImportoPagamento" _
                & vbCrLf & " ,IDBanca" _
                & vbCrLf & " ,Abi" _
                & vbCrLf & " ,Cab" _
                & vbCrLf & " ,idTransazione" _
                & vbCrLf & " ,Pagato" _
                & vbCrLf & " ,Presentata" _
                & vbCrLf & " ,Note" _
                & vbCrLf & " ,NumeroRiba" _
                & vbCrLf & " ,Emetti"

        ' No WHERE clause: every source row is inserted, including rows whose IdFornitore has no
        ' matching contact in the target.
        Ssql = Ssql & vbCrLf & " from [" & Replace(Nome_Db, "]", "]]") & "].[dbo].[ClientiAnticipoFatture]"

        CreaEseguiSpExport(Ssql)

        Exit Sub
errExport_ClientiAnticipoFatture:
        ' Same report-and-resume handling as the other exports.
        MsgBox(Err.Description)
        Resume Next

    End Sub
    ''' <summary>
    ''' Copies every ClientiFattureAnticipate row unfiltered; its twenty columns appear twice, once
    ''' per side of the INSERT ... SELECT.
    ''' </summary>
    Public Sub Export_ClientiFattureAnticipate(ByRef Nome_Database As String, ByRef C_Sede As Double)

        On Error GoTo errExport_ClientiFattureAnticipate
        Err.Clear()

        Ssql = ""

        Ssql = Ssql & vbCrLf & "INSERT INTO [" & Replace(Nome_Database, "]", "]]") & "].[dbo].[ClientiFattureAnticipate] ("
        ' The Mio-prefixed bank columns and the plain ABI, CAB, CCORRENTE and Cin are separate
        ' columns, so each must sit in the same slot in both lists.
        Ssql = Ssql & vbCrLf & "NumeroDistinta" _
                & vbCrLf & " ,dataDistinta" _
                & vbCrLf & " ,MioABI" _
                & vbCrLf & " ,MioCAB" _
                & vbCrLf & " ,MioCCORRENTE" _
                & vbCrLf & " ,Miocin" _
                & vbCrLf & " ,CodiceSia" _
                & vbCrLf & " ,NumeroRiba" _
                & vbCrLf & " ,IdFornitore" _
                & vbCrLf & " ,NumeroFattura" _
                & vbCrLf & " ,DataFattura" _
                & vbCrLf & " ,DataScadenza" _
                & vbCrLf & " ,ImportoRiba" _
                & vbCrLf & " ,ABI" _
                & vbCrLf & " ,CAB" _
                & vbCrLf & " ,CCORRENTE" _
                & vbCrLf & " ,Cin" _
                & vbCrLf & " ,Banca" _
                & vbCrLf & " ,NFatture" _
                & vbCrLf & " ,idBancaSbf" _
                & vbCrLf & " )"

        Ssql = Ssql & vbCrLf & " Select "
        ' A swap between two columns of the same type would not raise an error; the values would
        ' just land in the wrong column, so keep this order aligned with the INSERT list.
        Ssql = Ssql & vbCrLf & "NumeroDistinta" _
                & vbCrLf & " ,dataDistinta" _
                & vbCrLf & " ,MioABI" _
                & vbCrLf & " ,MioCAB" _
                & vbCrLf & " ,MioCCORRENTE" _
                & vbCrLf & " ,Miocin" _
                & vbCrLf & " ,CodiceSia" _
                & vbCrLf & " ,NumeroRiba" _
                & vbCrLf & " ,IdFornitore" _
                & vbCrLf & " ,NumeroFattura" _
                & vbCrLf & " ,DataFattura" _
                & vbCrLf & " ,DataScadenza" _
                & vbCrLf & " ,ImportoRiba" _
                & vbCrLf & " ,ABI" _
                & vbCrLf & " ,CAB" _
                & vbCrLf & " ,CCORRENTE" _
                & vbCrLf & " ,Cin" _
                & vbCrLf & " ,Banca" _
                & vbCrLf & " ,NFatture" _
                & vbCrLf & " ,idBancaSbf"

        ' Unfiltered, so running this before or after the other exports gives the same rows.
        Ssql = Ssql & vbCrLf & " from [" & Replace(Nome_Db, "]", "]]") & "].[dbo].[ClientiFattureAnticipate]"

        CreaEseguiSpExport(Ssql)

        Exit Sub
errExport_ClientiFattureAnticipate:
        MsgBox(Err.Description)
        Resume Next

    End Sub
    ''' <summary>
    ''' Copies the two-column Anno and Contatore table whole, with no filter.
    ''' </summary>
    Public Sub Export_ClientiImpegniContatore(ByRef Nome_Database As String, ByRef C_Sede As Double)

        On Error GoTo errExport_ClientiImpegniContatore
        Err.Clear()

        Ssql = ""

        Ssql = Ssql & vbCrLf & "INSERT INTO [" & Replace(Nome_Database, "]", "]]") & "].[dbo].[ClientiImpegniContatore] ("
        ' If the target already has a row for the same Anno, another one is still inserted;
        ' whether that succeeds depends on the target's keys.
        Ssql = Ssql & vbCrLf & "Anno" _
                & vbCrLf & " ,Contatore" _
                & vbCrLf & " )"

        Ssql = Ssql & vbCrLf & " Select "
        Ssql = Ssql & vbCrLf & "Anno" _
                & vbCrLf & " ,Contatore"

        ' Source rows are read from Nome_Db exactly as they are, so the target receives the
        ' source's Contatore values unchanged.
        Ssql = Ssql & vbCrLf & " from [" & Replace(Nome_Db, "]", "]]") & "].[dbo].[ClientiImpegniContatore]"

        CreaEseguiSpExport(Ssql)

        Exit Sub
errExport_ClientiImpegniContatore:
        MsgBox(Err.Description)
        Resume Next

    End Sub
    ''' <summary>
    ''' Copies ClientiImpegniProgetti rows whose IDImpegno already exists in the target
    ''' ClientiImpegniProgettiTesta. Export_ClientiImpegniProgettiTesta must run first; called
    ''' earlier, this inserts no rows.
    ''' </summary>
    Public Sub Export_ClientiImpegniProgetti(ByRef Nome_Database As String, ByRef C_Sede As Double)

        On Error GoTo errExport_ClientiImpegniProgetti
        Err.Clear()

        Ssql = ""

        Ssql = Ssql & vbCrLf & "INSERT INTO [" & Replace(Nome_Database, "]", "]]") & "].[dbo].[ClientiImpegniProgetti] ("
        ' IDImpegno is copied as a value, and the filter below relies on it matching the header
        ' rows already copied to the target.
        Ssql = Ssql & vbCrLf & "IDImpegno" _
                & vbCrLf & " ,Descrizione" _
                & vbCrLf & " ,IDConto" _
                & vbCrLf & " ,IDAttivita" _
                & vbCrLf & " ,IDGeoProvenienza" _
                & vbCrLf & " ,Imponibile" _
                & vbCrLf & " ,IdTraIva" _
                & vbCrLf & " ,DataScadenza" _
                & vbCrLf & " ,Numerotransazione" _
                & vbCrLf & " ,IDSede" _
                & vbCrLf & " )"

        Ssql = Ssql & vbCrLf & " Select "
        Ssql = Ssql & vbCrLf & "IDImpegno" _
                & vbCrLf & " ,Descrizione" _
                & vbCrLf & " ,IDConto" _
                & vbCrLf & " ,IDAttivita" _
                & vbCrLf & " ,IDGeoProvenienza" _
                & vbCrLf & " ,Imponibile" _
                & vbCrLf & " ,IdTraIva" _
                & vbCrLf & " ,DataScadenza" _
                & vbCrLf & " ,Numerotransazione" _
                & vbCrLf & " ,IDSede"

        Ssql = Ssql & vbCrLf & " from [" & Replace(Nome_Db, "]", "]]") & "].[dbo].[ClientiImpegniProgetti]"
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " Exists ( Select IDImpegno  "
        ' Checked against the target header table: a source row with IDImpegno 7 is copied only if
        ' the target ClientiImpegniProgettiTesta has a row with IDImpegno 7.
        Ssql = Ssql & vbCrLf & " from [" & Replace(Nome_Database, "]", "]]") & "].[dbo].[ClientiImpegniProgettiTesta]"
        Ssql = Ssql & vbCrLf & " where "
        ' Inside the subquery the bare IDImpegno resolves to the header table, while the
        ' three-part name points at the outer source row.
        Ssql = Ssql & vbCrLf & " IDImpegno = [" & Replace(Nome_Db, "]", "]]") & "].[dbo].[ClientiImpegniProgetti].IDImpegno"
        Ssql = Ssql & vbCrLf & ")"

        CreaEseguiSpExport(Ssql)

        Exit Sub
errExport_ClientiImpegniProgetti:
        MsgBox(Err.Description)
        Resume Next

    End Sub
    ''' <summary>
    ''' Copies header rows whose IDContatto matches idcontatto in the target ClientiCrediti. It must
    ''' run after Export_ClientiCrediti and before Export_ClientiImpegniProgetti and
    ''' Export_ClientiImpegniSpesi, which filter on this table.
    ''' </summary>
    Public Sub Export_ClientiImpegniProgettiTesta(ByRef Nome_Database As String, ByRef C_Sede As Double)

        On Error GoTo errExport_ClientiImpegniProgettiTesta
        Err.Clear()

        Ssql = ""

        Ssql = Ssql & vbCrLf & "INSERT INTO [" & Replace(Nome_Database, "]", "]]") & "].[dbo].[ClientiImpegniProgettiTesta] ("
        ' IDImpegno is carried over as a value, which lets both detail exports match their rows to
        ' these headers by that key in the target.
        Ssql = Ssql & vbCrLf & "IDContatto" _
                & vbCrLf & " ,IDImpegno" _
                & vbCrLf & " ,IdTraIva" _
                & vbCrLf & " ,IdPagamento" _
                & vbCrLf & " ,Descrizione" _
                & vbCrLf & " ,ImportoTotale" _
                & vbCrLf & " ,DataContratto" _
                & vbCrLf & " ,NumeroContratto" _
                & vbCrLf & " ,NR_Ref" _
                & vbCrLf & " )"

        Ssql = Ssql & vbCrLf & " Select "
        Ssql = Ssql & vbCrLf & "IDContatto" _
                & vbCrLf & " ,IDImpegno" _
                & vbCrLf & " ,IdTraIva" _
                & vbCrLf & " ,IdPagamento" _
                & vbCrLf & " ,Descrizione" _
                & vbCrLf & " ,ImportoTotale" _
                & vbCrLf & " ,DataContratto" _
                & vbCrLf & " ,NumeroContratto" _
                & vbCrLf & " ,NR_Ref"

        Ssql = Ssql & vbCrLf & " from [" & Replace(Nome_Db, "]", "]]") & "].[dbo].[ClientiImpegniProgettiTesta]"
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " Exists ( Select idcontatto  "
        ' With Nome_Database Dest this is an EXISTS over [Dest].[dbo].[ClientiCrediti]. A header
        ' whose contact has no credit row in Dest is not copied, and its detail rows are later
        ' skipped too, because they look for the header in Dest.
        Ssql = Ssql & vbCrLf & " from [" & Replace(Nome_Database, "]", "]]") & "].[dbo].[ClientiCrediti]"
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " idcontatto = [" & Replace(Nome_Db, "]", "]]") & "].[dbo].[ClientiImpegniProgettiTesta].IDcontatto"
        Ssql = Ssql & vbCrLf & ")"

        ' As in the other exports, nothing excludes headers already in the target, so a rerun can
        ' insert them twice.
        CreaEseguiSpExport(Ssql)

        Exit Sub
errExport_ClientiImpegniProgettiTesta:
        MsgBox(Err.Description)
        Resume Next

    End Sub
    ''' <summary>
    ''' Copies ClientiImpegniSpesi rows under the same rule as ClientiImpegniProgetti: only rows
    ''' whose IDImpegno is present in the target ClientiImpegniProgettiTesta.
    ''' </summary>
    Public Sub Export_ClientiImpegniSpesi(ByRef Nome_Database As String, ByRef C_Sede As Double)

        On Error GoTo errExport_ClientiImpegniSpesi
        Err.Clear()

        Ssql = ""

        Ssql = Ssql & vbCrLf & "INSERT INTO [" & Replace(Nome_Database, "]", "]]") & "].[dbo].[ClientiImpegniSpesi] ("
        ' The fourteen columns include Imponibile and ImponibileValuta, and Iva beside IdTraIva;
        ' position, not name, decides where each value lands.
        Ssql = Ssql & vbCrLf & "IDImpegno" _
                & vbCrLf & " ,IDTransazione" _
                & vbCrLf & " ,Descrizione" _
                & vbCrLf & " ,DataAcquisto" _
                & vbCrLf & " ,IDAttivita" _
                & vbCrLf & " ,IDGeoProvenienza" _
                & vbCrLf & " ,IDConto" _
                & vbCrLf & " ,IdTraIva" _
                & vbCrLf & " ,Imponibile" _
                & vbCrLf & " ,NR_Ref" _
                & vbCrLf & " ,IDImpegnoDettaglio" _
                & vbCrLf & " ,Iva" _
                & vbCrLf & " ,IdValuta" _
                & vbCrLf & " ,ImponibileValuta" _
                & vbCrLf & " )"

        Ssql = Ssql & vbCrLf & " Select "
        Ssql = Ssql & vbCrLf & "IDImpegno" _
                & vbCrLf & " ,IDTransazione" _
                & vbCrLf & " ,Descrizione" _
                & vbCrLf & " ,DataAcquisto" _
                & vbCrLf & " ,IDAttivita" _
                & vbCrLf & " ,IDGeoProvenienza" _
                & vbCrLf & " ,IDConto" _
                & vbCrLf & " ,IdTraIva" _
                & vbCrLf & " ,Imponibile" _
                & vbCrLf & " ,NR_Ref" _
                & vbCrLf & " ,IDImpegnoDettaglio" _
                & vbCrLf & " ,Iva" _
                & vbCrLf & " ,IdValuta" _
                & vbCrLf & " ,ImponibileValuta"

        Ssql = Ssql & vbCrLf & " from [" & Replace(Nome_Db, "]", "]]") & "].[dbo].[ClientiImpegniSpesi]"
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " Exists ( Select IDImpegno  "
        Ssql = Ssql & vbCrLf & " from [" & Replace(Nome_Database, "]", "]]") & "].[dbo].[ClientiImpegniProgettiTesta]"
        Ssql = Ssql & vbCrLf & " where "
        ' Correlated on IDImpegno exactly as in Export_ClientiImpegniProgetti, so both detail
        ' tables are limited to the same set of headers.
        Ssql = Ssql & vbCrLf & " IDImpegno = [" & Replace(Nome_Db, "]", "]]") & "].[dbo].[ClientiImpegniSpesi].IDImpegno"
        Ssql = Ssql & vbCrLf & ")"

        ' Run after the header export; the order between this and Export_ClientiImpegniProgetti
        ' does not matter, since neither filters on the other.
        CreaEseguiSpExport(Ssql)

        Exit Sub
errExport_ClientiImpegniSpesi:
        MsgBox(Err.Description)
        Resume Next

    End Sub
    ''' <summary>
    ''' Copies ClientiIncassi rows whose IdDebito matches a row in the target ClientiCrediti, so
    ''' ClientiCrediti must be exported first.
    ''' </summary>
    Public Sub Export_ClientiIncassi(ByRef Nome_Database As String, ByRef C_Sede As Double)

        On Error GoTo errExport_ClientiIncassi
        Err.Clear()

        Ssql = ""

        Ssql = Ssql & vbCrLf & "INSERT INTO [" & Replace(Nome_Database, "]", "]]") & "].[dbo].[ClientiIncassi] ("
        ' The twenty-one columns here and in the Select list below must stay aligned one to one.
        Ssql = Ssql & vbCrLf & "IdDebito" _
                & vbCrLf & " ,IdFornitore" _
                & vbCrLf & " ,NRrate" _
                & vbCrLf & " ,RataNr" _
                & vbCrLf & " ,IdData" _
                & vbCrLf & " ,DataPagamento" _
                & vbCrLf & " ,ImportoPagamento" _
                & vbCrLf & " ,Note" _
                & vbCrLf & " ,IDPagamento" _
                & vbCrLf & " ,IDBanca" _
                & vbCrLf & " ,Pagato" _
                & vbCrLf & " ,DataPagato" _
                & vbCrLf & " ,ImportoPagato" _
                & vbCrLf & " ,idprogettoRendiconto" _
                & vbCrLf & " ,idTransazione" _
                & vbCrLf & " ,idsede" _
                & vbCrLf & " ,Riba" _
                & vbCrLf & " ,Bloccata" _
                & vbCrLf & " ,Presentata" _
                & vbCrLf & " ,numerofattura" _
                & vbCrLf & " ,Seleziona" _
                & vbCrLf & " )"

        Ssql = Ssql & vbCrLf & " Select "
        Ssql = Ssql & vbCrLf & "IdDebito" _
                & vbCrLf & " ,IdFornitore" _
                & vbCrLf & " ,NRrate" _
                & vbCrLf & " ,RataNr" _
                & vbCrLf & " ,IdData" _
                & vbCrLf & " ,DataPagamento" _
                & vbCrLf & " ,ImportoPagamento" _
                & vbCrLf & " ,Note" _
                & vbCrLf & " ,IDPagamento" _
                & vbCrLf & " ,IDBanca" _
                & vbCrLf & " ,Pagato" _
                & vbCrLf & " ,DataPagato" _
                & vbCrLf & " ,ImportoPagato" _
                & vbCrLf & " ,idprogettoRendiconto" _
                & vbCrLf & " ,idTransazione" _
                & vbCrLf & " ,idsede" _
                & vbCrLf & " ,Riba" _
                & vbCrLf & " ,Bloccata" _
                & vbCrLf & " ,Presentata" _
                & vbCrLf & " ,numerofattura" _
                & vbCrLf & " ,Seleziona"

        Ssql = Ssql & vbCrLf & " from [" & Replace(Nome_Db, "]", "]]") & "].[dbo].[ClientiIncassi]"
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " Exists ( Select IdDebito  "
        ' The lookup reads the target ClientiCrediti, so credits that Export_ClientiCrediti left
        ' out also exclude their receipts here.
        Ssql = Ssql & vbCrLf & " from [" & Replace(Nome_Database, "]", "]]") & "].[dbo].[ClientiCrediti]"
        Ssql = Ssql & vbCrLf & " where "
        ' A source row with IdDebito 12 is copied only when the target ClientiCrediti has a row
        ' with IdDebito 12.
        Ssql = Ssql & vbCrLf & " IdDebito = [" & Replace(Nome_Db, "]", "]]") & "].[dbo].[ClientiIncassi].IdDebito"
        Ssql = Ssql & vbCrLf & ")"

        CreaEseguiSpExport(Ssql)

        Exit Sub
errExport_ClientiIncassi:
        MsgBox(Err.Description)
        Resume Next

    End Sub
    ''' <summary>
    ''' Copies ClientiRateIncassi rows under the same IdDebito rule as Export_ClientiIncassi,
    ''' against the target ClientiCrediti.
    ''' </summary>
    Public Sub Export_ClientiRateIncassi(ByRef Nome_Database As String, ByRef C_Sede As Double)

        On Error GoTo errExport_ClientiRateIncassi
        Err.Clear()

        Ssql = ""

        Ssql = Ssql & vbCrLf & "INSERT INTO [" & Replace(Nome_Database, "]", "]]") & "].[dbo].[ClientiRateIncassi] ("
        ' IdRata and IdDebito are both copied as values, so instalments keep the IdDebito the
        ' filter below compares.
        Ssql = Ssql & vbCrLf & "IdRata" _
                & vbCrLf & " ,IdDebito" _
                & vbCrLf & " ,IdTransazione" _
                & vbCrLf & " ,IdFornitore" _
                & vbCrLf & " ,DataPagato" _
                & vbCrLf & " ,ImportoPagato" _
                & vbCrLf & " ,IDBanca" _
                & vbCrLf & " )"

        Ssql = Ssql & vbCrLf & " Select "
        Ssql = Ssql & vbCrLf & "IdRata" _
                & vbCrLf & " ,IdDebito" _
                & vbCrLf & " ,IdTransazione" _
                & vbCrLf & " ,IdFornitore" _
                & vbCrLf & " ,DataPagato" _
                & vbCrLf & " ,ImportoPagato" _
                & vbCrLf & " ,IDBanca"

        Ssql = Ssql & vbCrLf & " from [" & Replace(Nome_Db, "]", "]]") & "].[dbo].[ClientiRateIncassi]"
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " Exists ( Select IdDebito  "
        Ssql = Ssql & vbCrLf & " from [" & Replace(Nome_Database, "]", "]]") & "].[dbo].[ClientiCrediti]"
        Ssql = Ssql & vbCrLf & " where "
        ' The comparison uses the three-part name of the source table, so each instalment is
        ' tested on its own IdDebito.
        Ssql = Ssql & vbCrLf & " IdDebito = [" & Replace(Nome_Db, "]", "]]") & "].[dbo].[ClientiRateIncassi].IdDebito"
        Ssql = Ssql & vbCrLf & ")"

        CreaEseguiSpExport(Ssql)

        Exit Sub
errExport_ClientiRateIncassi:
        MsgBox(Err.Description)
        Resume Next

    End Sub
    ''' <summary>
    ''' Copies ClientiRiba rows whose IdScadenziario has a match in the target ClientiCrediti, using
    ''' the same nineteen columns as Export_ClientiAnticipoFatture.
    ''' </summary>
    Public Sub Export_ClientiRiba(ByRef Nome_Database As String, ByRef C_Sede As Double)

        On Error GoTo errExport_ClientiRiba
        Err.Clear()

        Ssql = ""

        Ssql = Ssql & vbCrLf & "INSERT INTO [" & Replace(Nome_Database, "]", "]]") & "].[dbo].[ClientiRiba] ("
        Ssql = Ssql & vbCrLf & "IdScadenziario" _
                & vbCrLf & " ,IdFornitore" _
                & vbCrLf & " ,NumeroFattura" _
                & vbCrLf & " ,DataFattura" _
                & vbCrLf & " ,NRrate" _
                & vbCrLf & " ,RataNr" _
                & vbCrLf & " ,DataEmissione" _
                & vbCrLf & " ,DataPresentazione" _
                & vbCrLf & " ,DataScadenza" _
                & vbCrLf & " ,ImportoPagamento" _
                & vbCrLf & " ,IDBanca" _
                & vbCrLf & " ,Abi" _
                & vbCrLf & " ,Cab" _
                & vbCrLf & " ,idTransazione" _
                & vbCrLf & " ,Pagato" _
                & vbCrLf & " ,Presentata" _
                & vbCrLf & " ,Note" _
                & vbCrLf & " ,NumeroRiba" _
                & vbCrLf & " ,Emetti" _
                & vbCrLf & " )"

        Ssql = Ssql & vbCrLf & " Select "
        Ssql = Ssql & vbCrLf & "IdScadenziario" _
                & vbCrLf & " ,IdFornitore" _
                & vbCrLf & " ,NumeroFattura" _
                & vbCrLf & " ,DataFattura" _
                & vbCrLf & " ,NRrate" _
                & vbCrLf & " ,RataNr" _
                & vbCrLf & " ,DataEmissione" _
                & vbCrLf & " ,DataPresentazione" _
                & vbCrLf & " ,DataScadenza" _
                & vbCrLf & " ,ImportoPagamento" _
                & vbCrLf & " ,IDBanca" _
                & vbCrLf & " ,Abi" _
                & vbCrLf & " ,Cab" _
                & vbCrLf & " ,idTransazione" _
                & vbCrLf & " ,Pagato" _
                & vbCrLf & " ,Presentata" _
                & vbCrLf & " ,Note" _
                & vbCrLf & " ,NumeroRiba" _
                & vbCrLf & " ,Emetti"

        Ssql = Ssql & vbCrLf & " from [" & Replace(Nome_Db, "]", "]]") & "].[dbo].[ClientiRiba]"
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " Exists ( Select IdScadenziario  "
        Ssql = Ssql & vbCrLf & " from [" & Replace(Nome_Database, "]", "]]") & "].[dbo].[ClientiCrediti]"
        Ssql = Ssql & vbCrLf & " where "
        ' Here the correlation key is IdScadenziario; each export that depends on ClientiCrediti
        ' uses its own key against that same table: IdDebito, IdScadenziario, IdContatto or
        ' idcontatto.
        Ssql = Ssql & vbCrLf & " IdScadenziario = [" & Replace(Nome_Db, "]", "]]") & "].[dbo].[ClientiRiba].IdScadenziario"
        Ssql = Ssql & vbCrLf & ")"

        CreaEseguiSpExport(Ssql)

        Exit Sub
errExport_ClientiRiba:
        MsgBox(Err.Description)
        Resume Next

    End Sub
    ''' <summary>
    ''' Copies ClientiRibaEmesse rows whose IdContatto has a match in the target ClientiCrediti.
    ''' </summary>
    Public Sub Export_ClientiRibaEmesse(ByRef Nome_Database As String, ByRef C_Sede As Double)

        On Error GoTo errExport_ClientiRibaEmesse
        Err.Clear()

        Ssql = ""

        Ssql = Ssql & vbCrLf & "INSERT INTO [" & Replace(Nome_Database, "]", "]]") & "].[dbo].[ClientiRibaEmesse] ("
        ' Blank and TipoRecord are copied like every other column; the twelve entries here are
        ' mirrored in the same order in the Select list.
        Ssql = Ssql & vbCrLf & "IdRiba" _
                & vbCrLf & " ,IdContatto" _
                & vbCrLf & " ,Blank" _
                & vbCrLf & " ,TipoRecord" _
                & vbCrLf & " ,IdprogrDistinta" _
                & vbCrLf & " ,DataPagamento" _
                & vbCrLf & " ,Causale" _
                & vbCrLf & " ,Importo" _
                & vbCrLf & " ,Segno" _
                & vbCrLf & " ,Abi" _
                & vbCrLf & " ,Cab" _
                & vbCrLf & " ,CCorrente" _
                & vbCrLf & " )"

        Ssql = Ssql & vbCrLf & " Select "
        Ssql = Ssql & vbCrLf & "IdRiba" _
                & vbCrLf & " ,IdContatto" _
                & vbCrLf & " ,Blank" _
                & vbCrLf & " ,TipoRecord" _
                & vbCrLf & " ,IdprogrDistinta" _
                & vbCrLf & " ,DataPagamento" _
                & vbCrLf & " ,Causale" _
                & vbCrLf & " ,Importo" _
                & vbCrLf & " ,Segno" _
                & vbCrLf & " ,Abi" _
                & vbCrLf & " ,Cab" _
                & vbCrLf & " ,CCorrente"

        Ssql = Ssql & vbCrLf & " from [" & Replace(Nome_Db, "]", "]]") & "].[dbo].[ClientiRibaEmesse]"
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " Exists ( Select IdContatto  "
        Ssql = Ssql & vbCrLf & " from [" & Replace(Nome_Database, "]", "]]") & "].[dbo].[ClientiCrediti]"
        Ssql = Ssql & vbCrLf & " where "
        ' A source row is kept only if the target ClientiCrediti holds a row with the same
        ' IdContatto, so ClientiCrediti must be exported first.
        Ssql = Ssql & vbCrLf & " IdContatto = [" & Replace(Nome_Db, "]", "]]") & "].[dbo].[ClientiRibaEmesse].IdContatto"
        Ssql = Ssql & vbCrLf & ")"

        CreaEseguiSpExport(Ssql)

        Exit Sub
errExport_ClientiRibaEmesse:
        MsgBox(Err.Description)
        Resume Next

    End Sub
    ''' <summary>
    ''' Same shape as Export_ClientiCrediti, applied to FornitoriDebiti. It copies idProgetto as a
    ''' fifteenth column and has the same requirement that the target Contatti be filled first.
    ''' </summary>
    Public Sub Export_FornitoriDebiti(ByRef Nome_Database As String, ByRef C_Sede As Double)

        On Error GoTo errExport_FornitoriDebiti
        Err.Clear()

        Ssql = ""

        Ssql = Ssql & vbCrLf & "INSERT INTO [" & Replace(Nome_Database, "]", "]]") & "].[dbo].[FornitoriDebiti] ("
        Ssql = Ssql & vbCrLf & "IDFornitore" _
                & vbCrLf & " ,DataEmissione" _
                & vbCrLf & " ,ImportoDebito" _
                & vbCrLf & " ,Descrizione" _
                & vbCrLf & " ,IdPagamento" _
                & vbCrLf & " ,IDBanca" _
                & vbCrLf & " ,idProgettoRendiconto" _
                & vbCrLf & " ,idTransazione" _
                & vbCrLf & " ,idsede" _
                & vbCrLf & " ,DataRegistrazione" _
                & vbCrLf & " ,numerofattura" _
                & vbCrLf & " ,Riba" _
                & vbCrLf & " ,Presentata" _
                & vbCrLf & " ,Bloccata" _
                & vbCrLf & " ,idProgetto" _
                & vbCrLf & " )"
        ' The idProgetto column ends both lists, so the fifteen source values line up with the
        ' fifteen target columns.
        Ssql = Ssql & vbCrLf & " Select "
        Ssql = Ssql & vbCrLf & "IDFornitore" _
                & vbCrLf & " ,DataEmissione" _
                & vbCrLf & " ,ImportoDebito" _
                & vbCrLf & " ,Descrizione" _
                & vbCrLf & " ,IdPagamento" _
                & vbCrLf & " ,IDBanca" _
                & vbCrLf & " ,idProgettoRendiconto" _
                & vbCrLf & " ,idTransazione" _
                & vbCrLf & " ,idsede" _
                & vbCrLf & " ,DataRegistrazione" _
                & vbCrLf & " ,numerofattura" _
                & vbCrLf & " ,Riba" _
                & vbCrLf & " ,Presentata" _
                & vbCrLf & " ,Bloccata" _
                & vbCrLf & " ,idProgetto"
        Ssql = Ssql & vbCrLf & " from [" & Replace(Nome_Db, "]", "]]") & "].[dbo].[FornitoriDebiti]"
        Ssql = Ssql & vbCrLf & " where "
        ' This subquery selects IDContatto where the ClientiCrediti one selects IDFornitore; since
        ' EXISTS ignores the selected list, the two filters behave alike.
        Ssql = Ssql & vbCrLf & " Exists ( Select IDContatto  "
        Ssql = Ssql & vbCrLf & " from [" & Replace(Nome_Database, "]", "]]") & "].[dbo].[Contatti]"
        Ssql = Ssql & vbCrLf & " where "
        ' IDFornitore of each source debt is matched against IDContatto in the target Contatti;
        ' debts of a supplier missing there are not copied.
        Ssql = Ssql & vbCrLf & " IDContatto = [" & Replace(Nome_Db, "]", "]]") & "].[dbo].[FornitoriDebiti].IDFornitore"
        Ssql = Ssql & vbCrLf & ")"

        CreaEseguiSpExport(Ssql)

        Exit Sub
errExport_FornitoriDebiti:
        ' Report and resume: a failure here does not stop a caller that runs the exports in
        ' sequence.
        MsgBox(Err.Description)
        Resume Next

    End Sub
End Module
