' Imports exchange-rate tables from workbooks and semicolon-separated text files into database
' tables through ADODB recordsets. The workbook importers first drop and recreate their target
' table, call GetExcel, walk worksheet rows by index through MyXl adding one record per accepted
' row, and then call CloseExcel. The text importers stream lines into tables they open but do not
' create. Every method opens the same rrcd1 recordset, so imports run one after another.
' ImportaCambiAValuta also resolves names to ids with parameterized LIKE updates, deletes rows
' that stay unresolved and merges the rest into Cambifissi.
Imports ADODB

Module ImportaTabelleCambi
    ''' <summary>
    ''' Column count for the InforEuro table; ImportaInforEuroCsv sets it to 15 before building the
    ''' CREATE TABLE text, and no other method reads it.
    ''' </summary>
    Dim numeroColonne As Integer

    ''' <summary>
    ''' Escapes a value for a SQL Server LIKE pattern by wrapping [, % and _ in brackets so they
    ''' match literally. The bracket is replaced first, otherwise the brackets added around % and _
    ''' would be escaped again. Example: "A_1[x]%" becomes "A[_]1[[]x][%]".
    ''' </summary>
    Private Function ModelloLike(ByVal valore As String) As String
        Return Replace(Replace(Replace(valore, "[", "[[]"), "%", "[%]"), "_", "[_]")
    End Function

    ''' <summary>
    ''' Runs a command whose single ? placeholder is bound to valore as an input Unicode string
    ''' parameter, so valore is never spliced into the SQL text.
    ''' </summary>
    Private Sub EseguiConParametro(ByVal comando As String, ByVal valore As String)
        Dim cmd As New ADODB.Command
        cmd.ActiveConnection = cn
        cmd.CommandText = comando
        ' The parameter size is the value length but at least 1, so an empty string still declares
        ' a positive size.
        cmd.Parameters.Append(cmd.CreateParameter("p1", DataTypeEnum.adVarWChar, ParameterDirectionEnum.adParamInput, Math.Max(1, Len(valore)), valore))
        cmd.Execute()
    End Sub

    ''' <summary>
    ''' Rebuilds InforEuro with fifteen text columns and copies worksheet rows 7 to 299 into it,
    ''' keeping a row only when IsNt of its column-5 cell is False.
    ''' </summary>
    Public Sub ImportaInforEuroCsv(ByRef NomeFile As String)
        ' Resume Next lets the DROP fail quietly when InforEuro does not exist yet, so the table
        ' is still created.
        On Error Resume Next
        Apri_SCTemp()
        sql = "DROP TABLE InforEuro"
        cn_temp.Execute(sql)
        ' From here any failing statement jumps to Chiudi, whose Resume Next continues with the
        ' following statement, so an error skips one step instead of ending the import.
        On Error GoTo Chiudi
        numeroColonne = 15

        sql = "CREATE TABLE InforEuro (" & vbNewLine
        ' Col1 to Col14 are written with a trailing comma and Col15 is appended without one,
        ' giving a valid column list of fifteen varchar(255) columns.
        For i = 1 To numeroColonne - 1
            sql = sql & vbNewLine & "[Col" & i & "] varchar (255) NULL, " & vbNewLine
        Next
        sql = sql & vbNewLine & "[Col" & numeroColonne & "] varchar (255) NULL " & vbNewLine
        sql = sql & vbNewLine & ")"
        EseguiSqlCommTmp(sql)
        numeroColonne = 15
        GetExcel(NomeFile)

        On Error GoTo Chiudi
        With rrcd1
            .Open("InforEuro", cn_temp, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            On Error GoTo Chiudi
            i = 7
            ' Do Until i = 300 processes rows 7 through 299; row 300 is not read.
            Do Until i = 300
                MyXl.Application.Cells.Item(i, 2).Select()

                If IsNt(MyXl.Application.Cells.Item(i, 5).Value) = False Then
                    .AddNew()
                    ' Cells 1 to 15 map one to one onto Col1 to Col15; ADO matches field names
                    ' regardless of case, so col2 finds Col2.
                    .Fields("Col1").Value = MyXl.Application.Cells.Item(i, 1).Value
                    .Fields("col2").Value = MyXl.Application.Cells.Item(i, 2).Value
                    .Fields("col3").Value = MyXl.Application.Cells.Item(i, 3).Value
                    .Fields("col4").Value = MyXl.Application.Cells.Item(i, 4).Value
                    .Fields("col5").Value = MyXl.Application.Cells.Item(i, 5).Value
                    .Fields("col6").Value = MyXl.Application.Cells.Item(i, 6).Value
                    .Fields("col7").Value = MyXl.Application.Cells.Item(i, 7).Value
                    .Fields("col8").Value = MyXl.Application.Cells.Item(i, 8).Value
                    .Fields("col9").Value = MyXl.Application.Cells.Item(i, 9).Value
                    .Fields("col10").Value = MyXl.Application.Cells.Item(i, 10).Value
                    .Fields("col11").Value = MyXl.Application.Cells.Item(i, 11).Value
                    .Fields("col12").Value = MyXl.Application.Cells.Item(i, 12).Value
                    .Fields("col13").Value = MyXl.Application.Cells.Item(i, 13).Value
                    .Fields("col14").Value = MyXl.Application.Cells.Item(i, 14).Value
                    .Fields("col15").Value = MyXl.Application.Cells.Item(i, 15).Value
                    .Update()
                End If
                On Error GoTo Chiudi
                i = i + 1
            Loop
            CloseExcel()
        End With
        Close_rrcd()
        Exit Sub
Chiudi:
        Resume Next
    End Sub
    ''' <summary>
    ''' Recreates the TempCambi table suffixed with NomePc and loads currency code, start, end and
    ''' rate from columns 1 to 4, tagging each stored row with C_Progetto.
    ''' </summary>
    Public Sub ImportaCambiTabella(ByRef NomeFile As String, ByVal C_Progetto As Double)
        On Error Resume Next
        ' A failing DROP on first use goes to Chiudi and resumes at the next statement, so the
        ' CREATE still runs.
        On Error GoTo Chiudi
        sql = "DROP TABLE TempCambi" & NomePc
        cn.Execute(sql)
        numeroColonne = 15

        sql = "CREATE TABLE TempCambi" & NomePc & "(" & vbNewLine

        sql = sql & vbNewLine & "[ColIsoValuta] varchar (3) NULL, " & vbNewLine
        sql = sql & vbNewLine & "[ColInizio] smalldatetime   NULL, " & vbNewLine
        sql = sql & vbNewLine & "[ColFine] smalldatetime   NULL, " & vbNewLine
        sql = sql & vbNewLine & "[ColTasso] decimal (18,6) NULL, " & vbNewLine
        sql = sql & vbNewLine & "[IdValuta] int NULL, " & vbNewLine  'aggiunto dopo
        sql = sql & vbNewLine & "[IdProgetto] int NULL " & vbNewLine  'aggiunto dopo
        sql = sql & vbNewLine & ")"
        cn.Execute(sql)
        GetExcel(NomeFile)

        Dim cactivo As Integer
        On Error GoTo Chiudi
        cactivo = 0
        With rrcd1
            .Open("TempCambi" & NomePc, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            On Error GoTo Chiudi
            i = 2
            ' Rows 2 to 4999 are scanned; a row is stored only when IsNt of column 1 is False and
            ' column 2 passes IsDate.
            Do Until i = 5000
                MyXl.Application.Cells.Item(i, 2).Select()
                'ColIsoValuta, ColInizio, ColFine, ColTasso
                If IsNt(MyXl.Application.Cells.Item(i, 1).Value) = False Then
                    If IsDate(MyXl.Application.Cells.Item(i, 2).Value) = True Then
                        .AddNew()
                        .Fields(0).Value = MyXl.Application.Cells.Item(i, 1).Value
                        .Fields(1).Value = MyXl.Application.Cells.Item(i, 2).Value
                        .Fields(2).Value = MyXl.Application.Cells.Item(i, 3).Value
                        .Fields(3).Value = MyXl.Application.Cells.Item(i, 4).Value
                        ' Fields(4), IdValuta, is left unset; Fields(5) is IdProgetto and receives
                        ' C_Progetto, stored into an int column.
                        .Fields(5).Value = C_Progetto
                        .Update()
                    End If
                Else
                    ' cactivo counts every row rejected by the column-1 test and is never reset,
                    ' so the scan stops at the 11th such row even when they are not consecutive;
                    ' rows failing only the date test are not counted.
                    cactivo = cactivo + 1
                    If cactivo > 10 Then
                        Exit Do
                    End If
                End If
                On Error GoTo Chiudi
                i = i + 1
            Loop

            CloseExcel()
        End With
        Close_rrcd()
        Exit Sub
Chiudi:
        Resume Next
    End Sub

    ''' <summary>
    ''' Appends each line of Nometxt after the first to CambiUic on cn_temp as one record, splitting
    ''' it at semicolons. The reader is opened before the handler is set, so an error opening
    ''' Nometxt is raised to the caller.
    ''' </summary>
    Public Sub ImportazioneUICTxt(ByRef Nometxt As String)
        Dim stringaLetta As String
        Dim t, st, s As Integer

        Apri_SCTemp()

        With rrcd1
            .Open("CambiUic", cn_temp, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            objStreamReader = New System.IO.StreamReader(Nometxt)

            On Error GoTo Chiudi
            ' The first line is read before the loop and never stored, so it acts as a header;
            ' each pass reads the next line, and the inner IsNt check keeps the final end-of-file
            ' read from being stored before the loop condition ends it.
            stringaLetta = objStreamReader.ReadLine()
            Do Until IsNt(stringaLetta)
                stringaLetta = objStreamReader.ReadLine()
                If IsNt(stringaLetta) = False Then
                    Stringa = stringaLetta
                    .AddNew()
                    t = 0
                    st = 0 : s = 0
                    ' The For variable doubles as the cursor: InStr moves st to the next
                    ' semicolon, Mid takes the text before it and Next steps past it. For
                    ' "EUR;1,5;X" fields 0 and 1 get "EUR" and "1,5"; for the last piece, when
                    ' IsNt accepts the InStr result, st becomes Len + 1, field 2 gets "X" and the
                    ' loop ends. A trailing semicolon adds no empty field.
                    For st = 1 To Len(Stringa)
                        t = st
                        st = InStr(t, Stringa, ";")
                        If IsNt(st) Then st = Len(Stringa) + 1
                        .Fields(s).Value = Mid(Stringa, t, st - t)
                        s = s + 1
                    Next
                    .Update()
                End If

            Loop
            objStreamReader.Close()
        End With
        Close_rrcd()
        Exit Sub
Chiudi:
        Resume Next
    End Sub
    ''' <summary>
    ''' Same header-skipping, semicolon-splitting import as ImportazioneUICTxt, into CambiUN; here
    ''' the reader is opened after the Chiudi handler is set, so an opening error resumes at the
    ''' next statement.
    ''' </summary>
    Public Sub ImportazioneUNTxt(ByRef Nometxt As String)
        Dim stringaLetta As String
        Dim t, st, s As Integer

        Apri_SCTemp()

        With rrcd1
            .Open("CambiUN", cn_temp, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

            On Error GoTo Chiudi
            objStreamReader = New System.IO.StreamReader(Nometxt)
            stringaLetta = objStreamReader.ReadLine()
            Do Until IsNt(stringaLetta)
                stringaLetta = objStreamReader.ReadLine()
                If IsNt(stringaLetta) = False Then
                    Stringa = stringaLetta
                    .AddNew()
                    t = 0
                    st = 0 : s = 0
                    For st = 1 To Len(Stringa)
                        t = st
                        st = InStr(t, Stringa, ";")
                        If IsNt(st) Then st = Len(Stringa) + 1
                        .Fields(s).Value = Mid(Stringa, t, st - t)
                        s = s + 1
                    Next
                    .Update()
                End If
            Loop
            objStreamReader.Close()
        End With
        Close_rrcd()
        Exit Sub
Chiudi:
        Resume Next
    End Sub
    ''' <summary>
    ''' Same import again, into CambiInforEuro, with the reader also opened under the Chiudi
    ''' handler.
    ''' </summary>
    Public Sub ImportazioneInforEuroTxt(ByRef Nometxt As String)
        Dim stringaLetta As String
        Dim t, st, s As Integer

        Apri_SCTemp()

        With rrcd1
            .Open("CambiInforEuro", cn_temp, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

            On Error GoTo Chiudi
            objStreamReader = New System.IO.StreamReader(Nometxt)
            stringaLetta = objStreamReader.ReadLine()
            Do Until IsNt(stringaLetta)
                stringaLetta = objStreamReader.ReadLine()
                If IsNt(stringaLetta) = False Then
                    Stringa = stringaLetta
                    .AddNew()
                    t = 0
                    st = 0 : s = 0
                    For st = 1 To Len(Stringa)
                        t = st
                        st = InStr(t, Stringa, ";")
                        If IsNt(st) Then st = Len(Stringa) + 1
                        .Fields(s).Value = Mid(Stringa, t, st - t)
                        s = s + 1
                    Next
                    .Update()
                End If

            Loop
            objStreamReader.Close()
        End With
        Close_rrcd()
        Exit Sub
Chiudi:
        Resume Next
    End Sub

    ''' <summary>
    ''' Loads fixed rates from a workbook into the CambiFissi table suffixed with NomePc, resolves
    ''' project and currency names to ids, deletes rows that do not resolve and merges the rest into
    ''' Cambifissi.
    ''' </summary>
    Public Sub ImportaCambiAValuta(ByVal NomeFile As String)

        Dim c As Double
        Dim ric As Integer
        Dim st As String
        Dim valoreCampo As String
        Dim var As Double

        On Error Resume Next
        sql = "DROP TABLE CambiFissi" & NomePc
        cn.Execute(sql)

        On Error GoTo Chiudi
        sql = "CREATE TABLE CambiFissi" & NomePc & " (" & vbNewLine
        sql = sql & vbNewLine & " [ID] [int] IDENTITY(1, 1) Not NULL"
        sql = sql & vbNewLine & ", [Progetto] [NVarchar](30)  NULL "
        sql = sql & vbNewLine & ", [ValutaReport] [NVarchar](5)  NULL "
        sql = sql & vbNewLine & ", [Valuta] [NVarchar](5)  NULL"
        sql = sql & vbNewLine & ", [IdProgetto] [int]  NULL "
        sql = sql & vbNewLine & ", [IdSede] [int] NULL "
        sql = sql & vbNewLine & ", [IdValutaReport] [int] NULL "
        sql = sql & vbNewLine & ", [IdValuta] [int] NULL "
        sql = sql & vbNewLine & ", [Inizio] [smalldatetime] NULL "
        sql = sql & vbNewLine & ", [Fine] [smalldatetime] NULL "
        sql = sql & vbNewLine & ", [Tasso] [decimal](18, 6) NULL "
        sql = sql & vbNewLine & ", [Dividi] [bit] NULL"
        sql = sql & vbNewLine & ")"
        cn.Execute(sql)
        GetExcel(NomeFile)


        ric = 0

        On Error GoTo Chiudi

        With rrcd1
            .Open("CambiFissi" & NomePc, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

            i = 2
            ' Rows 2 to 2999 are read; ric counts blank column-1 rows cumulatively, so the sixth
            ' blank ends the scan even with data rows in between.
            Do Until i = 3000
                If IsNt(Trim(MyXl.Application.Cells.Item(i, 1).Value)) Then

                    ric = ric + 1
                    If ric > 5 Then
                        Exit Do
                    End If
                Else
                    .AddNew()

                    MyXl.Application.Cells.Item(i, 1).Select()
                    .Fields("Progetto").Value = Trim(MyXl.Application.Cells.Item(i, 1).Value)         'Progetto
                    .Fields("ValutaReport").Value = Trim(MyXl.Application.Cells.Item(i, 2).Value)  'ValutaReport
                    .Fields("Valuta").Value = Trim(MyXl.Application.Cells.Item(i, 3).Value)  'Valuta

                    ' Any currency starting with eur, in any case, is stored as Euro, so EUR and
                    ' euro both become Euro before the id lookup.
                    If LCase(.Fields("ValutaReport").Value) Like "eur*" Then
                        .Fields("ValutaReport").Value = "Euro"
                    End If
                    If LCase(.Fields("Valuta").Value) Like "eur*" Then
                        .Fields("Valuta").Value = "Euro"
                    End If
                    ' Dividi defaults to True and becomes False when column 4 contains an x in
                    ' either case, for example X.
                    .Fields("Dividi").Value = True
                    If LCase(MyXl.Application.Cells.Item(i, 4).Value) Like "*x*" Then ' Dividi
                        .Fields("Dividi").Value = False
                    End If
                    .Fields("Inizio").Value = MyXl.Application.Cells.Item(i, 5).Value ' Inizio
                    .Fields("Fine").Value = MyXl.Application.Cells.Item(i, 6).Value   'Fine
                    .Fields("Tasso").Value = MyXl.Application.Cells.Item(i, 7).Value   'Tasso
                    .Update()
                End If
                i = i + 1
            Loop
            ' Closed here because rrcd1 is reopened below on grouped queries.
            .Close()
            CloseExcel()
        End With

        With rrcd1
            .Open("Select Progetto from CambiFissi" & NomePc & " GROUP BY Progetto", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            Do Until .EOF
                st = .Fields("Progetto").Value
                valoreCampo = st
                ' Each distinct name is looked up by F_IdTitoloBreve in its Controlla_Likestringa
                ' form, but the update matches the original text: ModelloLike escapes it and the
                ' trailing % makes a prefix match, so a value ABC also sets the id on rows named
                ' ABC1.
                st = Controlla_Likestringa(st)
                c = F_IdTitoloBreve(st)
                If IsNt(c) = False Then
                    EseguiConParametro("update CambiFissi" & NomePc & " Set idprogetto = " & c & " where progetto Like ?", ModelloLike(valoreCampo) & "%")
                End If
                .MoveNext()
            Loop
            .Close()
        End With

        With rrcd1
            .Open("Select Valuta from CambiFissi" & NomePc & " GROUP BY Valuta", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            Do Until .EOF
                var = 0.0#
                st = .Fields("Valuta").Value
                valoreCampo = st
                st = Controlla_Likestringa(st)
                ' Currency names match exactly because the escaped value gets no trailing %; the
                ' id itself is concatenated into the SQL text while the name goes through the
                ' parameter.
                var = F_Valuta(st)
                If IsNt(var) = False Then
                    EseguiConParametro("update CambiFissi" & NomePc & " set IdValuta = " & var & " where Valuta like ?", ModelloLike(valoreCampo))
                End If
                .MoveNext()
            Loop
            .Close()
        End With

        With rrcd1
            .Open("Select ValutaReport from CambiFissi" & NomePc & " GROUP BY ValutaReport", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            Do Until .EOF
                var = 0.0#
                st = .Fields("ValutaReport").Value
                valoreCampo = st
                st = Controlla_Likestringa(st)
                var = F_Valuta(st)
                If IsNt(var) = False Then
                    EseguiConParametro("update CambiFissi" & NomePc & " set IdValutaReport = " & var & " where ValutaReport like ?", ModelloLike(valoreCampo))
                End If
                .MoveNext()
            Loop
            .Close()
        End With


        ' Unresolved ids become 0 before the delete because the comparisons with 0 there would not
        ' match NULL.
        cn.Execute("update CambiFissi" & NomePc & " set idprogetto = 0 where idprogetto is null")
        ' IdSede is copied from progetti only for rows with a project id; other rows keep NULL and
        ' the next update sets them to 0.
        cn.Execute("update CambiFissi" & NomePc & " set idsede = (Select idsede from progetti where id = cambifissi" & NomePc & ".idprogetto) where not idprogetto =0")
        cn.Execute("update CambiFissi" & NomePc & " set idsede = 0 where idsede is null")

        cn.Execute("update CambiFissi" & NomePc & " set tasso = 0 where tasso is null")
        cn.Execute("update CambiFissi" & NomePc & " set idValuta = 0 where idValuta is null")
        cn.Execute("update CambiFissi" & NomePc & " set idValutareport = 0 where idValutareport is null")

        ' Removes every row with any zero id or rate, leaving only fully resolved rows for the
        ' merge.
        sql = "Delete from CambiFissi" & NomePc & " where "
        sql = sql & vbNewLine & " idsede = 0 OR idprogetto = 0 or tasso =0 or idValuta = 0 or idValutareport = 0"
        cn.Execute(sql)

        Dim inizio As Date

        With rrcd1
            .Open("Select * from CambiFissi" & NomePc, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            sql = .RecordCount
            ' Each remaining row looks for a Cambifissi row with the same project, currency,
            ' report currency and Inizio; with no match a record is added, otherwise the first
            ' match is overwritten, so importing the same start date again updates its rate, end
            ' and Dividi instead of duplicating it.
            Do Until .EOF
                sql = "select * from Cambifissi"
                sql = sql & vbNewLine & " Where"
                sql = sql & vbNewLine & " idprogetto = " & rrcd1.Fields("idprogetto").Value
                sql = sql & vbNewLine & " AND"
                sql = sql & vbNewLine & " IdValuta = " & rrcd1.Fields("IdValuta").Value
                sql = sql & vbNewLine & " AND"
                sql = sql & vbNewLine & " IdValutareport = " & rrcd1.Fields("idValutareport").Value
                sql = sql & vbNewLine & " AND"
                inizio = rrcd1.Fields("Inizio").Value
                sql = sql & vbNewLine & " Inizio = " & StringaData(inizio)
                rrcd2.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                If rrcd2.EOF Then rrcd2.AddNew()
                rrcd2.Fields("idprogetto").Value = rrcd1.Fields("idprogetto").Value
                rrcd2.Fields("idsede").Value = rrcd1.Fields("idsede").Value
                rrcd2.Fields("idValutareport").Value = rrcd1.Fields("idValutareport").Value
                rrcd2.Fields("IdValuta").Value = rrcd1.Fields("IdValuta").Value
                rrcd2.Fields("Inizio").Value = rrcd1.Fields("Inizio").Value
                rrcd2.Fields("Fine").Value = rrcd1.Fields("Fine").Value
                rrcd2.Fields("Dividi").Value = rrcd1.Fields("Dividi").Value
                rrcd2.Fields("Tasso").Value = rrcd1.Fields("Tasso").Value
                rrcd2.Update()
                ' rrcd2 is closed each pass because the next row reopens it on a new query.
                rrcd2.Close()
                rrcd1.MoveNext()
            Loop
            .Close()
        End With
        Exit Sub
Chiudi:
        ' Unlike the other methods, this handler shows each error in a message box before resuming
        ' at the next statement.
        MsgBox(Err.Description)
        Resume Next
    End Sub

End Module
