' Imports a CSV of monthly exchange rates and stores one rate per currency and period in CambiUic.
' When the form is shown, the user picks a file. ContaColonne copies it line by line to an
' intermediate text file, then splits each comma-separated line into the seven-column staging
' table InforEuro plus ApriDbsede.NomePc, and Ridimensiona shows that table in DataGrid1. The user
' enters a start and end date and the grid column names holding the ISO code and the rate;
' Command1 then rewrites the CambiUic rows for that start date. Carica_DateIEuro copies CambiUic
' rates into cambi for each project and currency, using the shared sql string and the rrcd
' recordsets, each closed before the next open.
Option Strict Off
Option Explicit On

Imports ADODB

Friend Class CambiUicImportaCsv
	Inherits System.Windows.Forms.Form
	Public WithEvents Elenco As New DataTable
	Public WithEvents ElencoCsv As New DataTable
	Public WithEvents progetti As New DataTable
	''' <summary>
	''' ISO code written by Salvataggio into CambiUic.IsoValuta; Azzera sets it to "0".
	''' </summary>
	Dim C_Valuta As String
    ''' <summary>
    ''' Replaced in Ridimensiona by a command created from cs, then disposed there and passed to
    ''' Cs_close.
    ''' </summary>
    Dim Command As New SqlClient.SqlCommand
    ''' <summary>
    ''' Keeps the text of the last query that filled DataGrid1.
    ''' </summary>
    Dim StringaExportDataGrid1 As String


	''' <summary>
	''' Key of the CambiUic row Salvataggio edits: when IsNt holds for it a new row is added,
	''' otherwise the row whose IdAutoNumber equals it is updated. Reset to 0 after each save.
	''' </summary>
	Dim C_cambio As Double
	''' <summary>
	''' Output flag of Formatta_data, read by Inizio_Leave and Fine_Leave right after the call.
	''' </summary>
	Dim valida As Boolean
	''' <summary>
	''' Date text handed to Formatta_data by reference and read back as the normalised value.
	''' </summary>
	Dim Val_Data As String
	Private WithEvents ShowAllLabel As New ToolStripStatusLabel("Show &All")

    ''' <summary>
    ''' Two passes. The first copies the chosen file to a fixed intermediate text file. The second
    ''' rebuilds the per-machine staging table and fills it from that copy, one row per line.
    ''' NomeFile is passed ByRef but is not changed here.
    ''' </summary>
    Private Sub ContaColonne(ByRef NomeFile As String)

        On Error Resume Next
        objStreamReader = New System.IO.StreamReader(NomeFile)
        Dim cnt, GLenght As Integer
        Dim tempText As String
        tempText = objStreamReader.ReadLine

        On Error Resume Next
        objStreamWriter = New System.IO.StreamWriter("C:\coge\cogedati\inforeuro.txt")

        Dim cntRow As Integer = 1
        ' From here on, any error jumps to L0, which resumes at the statement after the one that
        ' failed. A bad line therefore loses only the failing steps and the import goes on.
        On Error GoTo L0
        ' Each line read is first written out whole. The inner loop then writes again every piece
        ' that lies between consecutive LF positions in that line; cntRow counts those extra
        ' pieces.
        Do While tempText IsNot Nothing
            cnt = InStr(1, tempText, vbLf)
            If IsNt(cnt) Then cnt = Len(tempText)
            sql = tempText
            objStreamWriter.WriteLine(sql)
            Do While Not cnt = Len(tempText)
                'Due Righe
                GLenght = cnt
                ' Example for "a<LF>bc<LF>d": the first LF is at 2 and the next at 5, so
                ' Mid(tempText, 3, 2) writes "bc".
                cnt = InStr(cnt + 1, tempText, vbLf)
                If IsNt(cnt) Then cnt = Len(tempText)
                If Not (GLenght = cnt) Then
                    sql = Mid$(tempText, GLenght, 1) + vbCrLf
                    sql = Mid$(tempText, GLenght + 1, cnt - GLenght - 1)
                    objStreamWriter.WriteLine(sql)
                    cntRow += 1

                End If

            Loop
            tempText = objStreamReader.ReadLine()
        Loop

        objStreamReader.Close()

        objStreamWriter.Close()

        ' Errors are skipped here. If the table already exists, the create fails and the delete
        ' below empties it, so every import starts from an empty staging table named after the
        ' machine.
        On Error Resume Next
        sql = " create table InforEuro" & ApriDbsede.NomePc & "  ("
        sql = sql + vbCrLf + " [Col001] varchar (255) NULL, "
        sql = sql + vbCrLf + " [Col002] varchar (255) NULL, "
        sql = sql + vbCrLf + " [Col003] varchar (255) NULL, "
        sql = sql + vbCrLf + " [Col004] varchar (255) NULL, "
        sql = sql + vbCrLf + " [Col005] varchar (255) NULL, "
        sql = sql + vbCrLf + " [Col006] varchar (255) NULL, "
        sql = sql + vbCrLf + " [Col007] varchar (255) NULL"
        sql = sql + vbCrLf + " )"
        cn.Execute(sql)

        sql = "Delete FROM InforEuro" & ApriDbsede.NomePc
        cn.Execute(sql)

        objStreamReader = New System.IO.StreamReader("C:\coge\cogedati\inforeuro.txt")
        ' The first line of the copy is read and dropped, so it is never loaded; the second read
        ' gives the first data row.
        tempText = objStreamReader.ReadLine
        tempText = objStreamReader.ReadLine
        With rrcd1
            .Open("InforEuro" & ApriDbsede.NomePc, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

            Do While tempText IsNot Nothing
                .AddNew()
                ' Fields one to six each end at the next comma and the seventh takes the rest of
                ' the line. A comma inside quotes still splits a field. For "USD,1.08,…" the first
                ' comma is at 4, so col001 is Mid(1, 3) = "USD". The next comma is at 9, so col002
                ' is Mid(5, 4) = "1.08".
                cnt = InStr(1, tempText, ",")

                .Fields("col001").Value = Mid$(tempText, 1, cnt - 1)
                GLenght = cnt
                ' With fewer than six commas InStr returns 0 and the Mid length goes negative.
                ' That Mid fails and the handler skips it, so that column stays unset for the row.
                cnt = InStr(GLenght + 1, tempText, ",")
                .Fields("col002").Value = Mid$(tempText, GLenght + 1, cnt - GLenght - 1)

                GLenght = cnt
                cnt = InStr(GLenght + 1, tempText, ",")
                .Fields("col003").Value = Mid$(tempText, GLenght + 1, cnt - GLenght - 1)

                GLenght = cnt
                cnt = InStr(GLenght + 1, tempText, ",")
                .Fields("col004").Value = Mid$(tempText, GLenght + 1, cnt - GLenght - 1)

                GLenght = cnt
                cnt = InStr(GLenght + 1, tempText, ",")
                .Fields("col005").Value = Mid$(tempText, GLenght + 1, cnt - GLenght - 1)

                GLenght = cnt
                cnt = InStr(GLenght + 1, tempText, ",")
                .Fields("col006").Value = Mid$(tempText, GLenght + 1, cnt - GLenght - 1)

                ' The last field runs from after the sixth comma to the end of the line, so any
                ' further commas stay inside col007.
                GLenght = cnt
                cnt = Len(tempText)
                .Fields("col007").Value = Mid$(tempText, GLenght + 1, cnt - GLenght)

                ' Every column has its dots turned into commas. For example 1.0812 is stored as
                ' 1,0812, the comma-decimal form read later when the rate is taken from the grid.
                .Fields("col001").Value = Replace(.Fields("col001").Value, ".", ",")
                .Fields("col002").Value = Replace(.Fields("col002").Value, ".", ",")
                .Fields("col003").Value = Replace(.Fields("col003").Value, ".", ",")
                .Fields("col004").Value = Replace(.Fields("col004").Value, ".", ",")
                .Fields("col005").Value = Replace(.Fields("col005").Value, ".", ",")
                .Fields("col006").Value = Replace(.Fields("col006").Value, ".", ",")
                .Fields("col007").Value = Replace(.Fields("col007").Value, ".", ",")


                .Update()
                tempText = objStreamReader.ReadLine()
            Loop

            objStreamReader.Close()


            .Close()
        End With

        Exit Sub
L0:
        Resume Next
    End Sub

    ''' <summary>
    ''' Saves the staging rates for the typed period. All four inputs must be filled in. The staging
    ''' table must hold a USD row whose rate is not above 200, or the save stops with a message.
    ''' </summary>
    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click

        If IsNt(Inizio.Text) Then Exit Sub

        If IsNt(Fine.Text) Then Exit Sub
        If IsNt(CTasso.Text) Then Exit Sub
        If IsNt(CValuta.Text) Then Exit Sub

        Dim tassoUsd As Double
        Dim DtD As Date

        On Error Resume Next

        sql = " select * from InforEuro" & ApriDbsede.NomePc
        sql = sql & vbCrLf & " where "
        ' The ISO column is chosen by the header text of the grid column named in CValuta. Any "]"
        ' in it is doubled so it stays a valid bracketed SQL Server identifier.
        sql = sql & vbCrLf & " [" & Replace(DataGrid1.Columns(CValuta.Text).HeaderText, "]", "]]") & "] like 'USD'"

        With rrcd1
            .Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

            If .EOF Then
                .Close()
                MsgBox(S_NoRcd)

                Exit Sub

            End If

            ' CTasso.Text is used as a field name, so it must already hold a column name such as
            ' Col002; CTasso_KeyPress turns a typed digit into that name.
            tassoUsd = .Fields(CTasso.Text).Value
            If tassoUsd > 200 Then
                .Close()
                MsgBox(FormatNumber(tassoUsd, 6) & vbCrLf & S_WarnUsdRate)
                Exit Sub
            End If

            .Close()
        End With
        CmdPlay_Click(Me)

        ' All CambiUic rows with this start date are removed before the loop, so the import
        ' replaces the period rather than adding to it.
        EseguiSqlComm("delete from cambiUIC where inizio =" & StringaData(Inizio.Text))

        DtD = CDate(Inizio.Text)

        TblInput = "DElete from CambiUic"
        TblInput = TblInput & " Where inizio =" & StringaData(DtD)

        cn.Execute(TblInput)

        C_rig = 0
        ' Skips grid rows with an empty currency cell and rows whose currency starts with "eur" in
        ' any case. The ISO code is the first three characters, trimmed, so "USD Dollaro" gives
        ' "USD".
        Do Until C_rig = DataGrid1.Rows.Count
            If Not IsNt(DataGrid1.Rows(C_rig).Cells(CValuta.Text).Value) And Not LCase(DataGrid1.Rows(C_rig).Cells(CValuta.Text).Value) Like "eur*" Then

                TblInput = "select * from CambiUic"
                TblInput = TblInput & " where"
                TblInput = TblInput & " IsoValuta ='" & Replace(Trim(Mid(DataGrid1.Rows(C_rig).Cells(CValuta.Text).Value, 1, 3)), "'", "''") & "'"
                TblInput = TblInput & " and"
                TblInput = TblInput & " inizio =" & StringaData(DtD)
                With rrcd1
                    ' Reopens the currency and date row if one exists; otherwise a new row is
                    ' added. Either way the same fields are written next.
                    .Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                    If rrcd1.EOF Then
                        .AddNew()

                    Else
                        .MoveFirst()
                    End If
                    Stringa = Trim(Mid(DataGrid1.Rows(C_rig).Cells(CValuta.Text).Value, 1, 3))

                    .Fields("IsoValuta").Value = Stringa
                    ' Start and end are stored as short-date text made from the two boxes.
                    .Fields("Inizio").Value = FormatDateTime(CDate(Inizio.Text), DateFormat.ShortDate)
                    .Fields("Fine").Value = FormatDateTime(CDate(Fine.Text), DateFormat.ShortDate)
                    ' A rate cell that is not numeric is saved as 1.
                    If IsNumeric(DataGrid1.Rows(C_rig).Cells(CTasso.Text).Value) Then
                        .Fields("Tasso").Value = DataGrid1.Rows(C_rig).Cells(CTasso.Text).Value
                    Else
                        .Fields("Tasso").Value = 1
                    End If
                End With
                rrcd1.Update()

                rrcd1.Close()
            End If
            C_rig = C_rig + 1
        Loop

        On Error Resume Next
        CmdStop_Click(Me)


        Close_rrcd()
        Me.Close()


    End Sub

    Private Sub Command35_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command35.Click

        Me.Close()
    End Sub

    ''' <summary>
    ''' On Enter, turns a typed column number into a column name and shows the current row's rate to
    ''' six decimals. For example "2" becomes "Col002". Only a single digit maps onto Col001 to
    ''' Col007; "10" gives "Col0010".
    ''' </summary>
    Private Sub CTasso_KeyPress(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles CTasso.KeyPress

        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then
            eventArgs.Handled = True

            On Error GoTo L0
            Dim datagrid2Add As String
            If IsNumeric(CTasso.Text) Then
                datagrid2Add = "Col00" & CTasso.Text
            Else
                datagrid2Add = CTasso.Text
            End If
            CTasso.Text = datagrid2Add
            Tasso.Text = FormatNumber(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells(datagrid2Add).Value, 6)
            Command1.Focus()
            Exit Sub
' Reached when the column name does not exist or the cell cannot be formatted; the box keeps the
' converted text.
L0:
            MsgBox(S_WrongSelectio)
        End If

    End Sub

    ''' <summary>
    ''' Same column-name conversion as CTasso_KeyPress, but errors are ignored. The preview shows
    ''' the first three characters of the current row's cell, then focus moves to the rate column
    ''' box.
    ''' </summary>
    Private Sub CValuta_KeyPress(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles CValuta.KeyPress

        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then
            On Error Resume Next
            eventArgs.Handled = True
            Dim datagrid2Add As String
            If IsNumeric(CValuta.Text) Then
                datagrid2Add = "Col00" & CValuta.Text
            Else
                datagrid2Add = CValuta.Text
            End If
            CValuta.Text = datagrid2Add
            Valuta.Text = Trim(Mid(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells(datagrid2Add).Value, 1, 3))
            CTasso.Focus()
        End If

    End Sub

    ''' <summary>
    ''' A start date is required first. The grid is reloaded, and an empty end date defaults to the
    ''' last day of the start month: DateSerial with day 0 of month m+1 gives the last day of month
    ''' m.
    ''' </summary>
    Private Sub Fine_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Fine.Enter
        If IsNt(Inizio.Text) Then
            Inizio.Focus()
            Exit Sub
        End If
        On Error Resume Next
        Ridimensiona()

        If IsNt(Fine.Text) Then
            Fine.Text = DateSerial(Year(CDate(Inizio.Text)), Month(CDate(Inizio.Text)) + 1, 0)
        End If

        With Fine
            .Select(0, Len(.Text))
        End With

    End Sub

    Private Sub Fine_KeyPress(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Fine.KeyPress

        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        ' Enter or Tab both move on to the currency column box.
        If KeyAscii = 13 Or KeyAscii = 9 Then

            eventArgs.Handled = True
            CValuta.Focus()
        End If

    End Sub

    ''' <summary>
    ''' An invalid non-empty date keeps focus with the text selected. A valid date is written back
    ''' in its normalised form and must not fall before the start date, or it is cleared.
    ''' </summary>
    Private Sub Fine_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Fine.Leave

        Val_Data = Fine.Text
        Formatta_data(Val_Data, valida)

        If Not valida And Not IsNt(Val_Data) Then

            Fine.SelectionStart = 0
            Fine.SelectionLength = Len(Fine.Text)
            Fine.Focus()

        ElseIf valida Then
            Fine.Text = Val_Data
            If CDate(Fine.Text) < CDate(Inizio.Text) Then
                MsgBox(S_WrongDate, MsgBoxStyle.Critical)
                Fine.Text = ""
                Fine.Focus()
            End If
        End If

    End Sub

    ''' <summary>
    ''' For each project with a non-zero infoeuro and each currency of its seat, copies the CambiUic
    ''' rates from the project start date onward into cambi. It then stretches the first and last
    ''' periods to fixed outer dates and closes the form.
    ''' </summary>
    Private Sub Carica_DateIEuro()

        Close_rrcd()

        sql = "select "
        sql = sql & vbCrLf & " progetti.Id, "
        sql = sql & vbCrLf & " progetti.Titolobreve,"
        sql = sql & vbCrLf & " progetti.infoeuro, "
        sql = sql & vbCrLf & " valuteloco.descrizione, "
        sql = sql & vbCrLf & " elencosedi.città, "
        sql = sql & vbCrLf & " valuteloco.id as idValuta, "
        sql = sql & vbCrLf & " progetti.IdDateStart, "
        sql = sql & vbCrLf & " progetti.Idsede "
        sql = sql & vbCrLf & " from "
        sql = sql & vbCrLf & " progetti "
        sql = sql & vbCrLf & " left JOIN valuteloco"
        sql = sql & vbCrLf & " ON progetti.IdSede = valuteloco.IdSede "
        sql = sql & vbCrLf & " left JOIN elencosedi"
        sql = sql & vbCrLf & " ON progetti.IdSede = elencosedi.IdSede "
        sql = sql & vbCrLf & " Where "
        sql = sql & vbCrLf & "  not progetti.infoeuro =   0"

        sql = sql & vbCrLf & " order by "
        sql = sql & vbCrLf & " progetti.Titolobreve,"
        sql = sql & vbCrLf & " valuteloco.descrizione"

        rrcd3.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        ' With no matching projects, the form closes after the message.
        If rrcd3.EOF Then
            rrcd3.Close()
            MsgBox(S_NoRcd)
            Me.Close()
            Exit Sub
        End If

        rrcd3.MoveFirst()

        Do Until rrcd3.EOF
            ' Like with no wildcard compares the whole text and, under the default binary compare,
            ' is case-sensitive. Only the exact descriptions "local" and "euro" are skipped.
            If rrcd3.Fields("descrizione").Value Like "local" Then GoTo SaltaVal
            If rrcd3.Fields("descrizione").Value Like "euro" Then GoTo SaltaVal


            sql = "select "
            sql = sql & vbCrLf & " * "
            sql = sql & vbCrLf & " from "
            sql = sql & vbCrLf & " CambiUic "
            sql = sql & vbCrLf & " Where "

            ' AND binds tighter than OR, so this selects the rows for this ISO code whose start is
            ' equal to or later than the project start date.
            sql = sql & vbCrLf & " isoValuta ='" & Replace(rrcd3.Fields("descrizione").Value & "", "'", "''") & "'"
            sql = sql & vbCrLf & " and "
            sql = sql & vbCrLf & " inizio =" & StringaData(rrcd3.Fields("iddatestart").Value)
            sql = sql & vbCrLf & " or "
            sql = sql & vbCrLf & " isoValuta ='" & Replace(rrcd3.Fields("descrizione").Value & "", "'", "''") & "'"
            sql = sql & vbCrLf & " and "
            sql = sql & vbCrLf & " inizio >" & StringaData(rrcd3.Fields("iddatestart").Value)

            sql = sql & vbCrLf & " order by "
            sql = sql & vbCrLf & " inizio "

            rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

            If Not rrcd0.EOF Then
                ProgressBar1.Visible = True
                ' The progress step is Maximum divided by the row count; the clamp below stops
                ' rounding from pushing the bar past Maximum.
                rrcd0.MoveLast()
                Passi = rrcd0.RecordCount
                Passi = ProgressBar1.Maximum / Passi
                Passo_attuale = 0
                rrcd0.MoveFirst()

            End If

            Do Until rrcd0.EOF

                ' The rate is converted to Decimal. The decimal separator in its text is then
                ' turned into a dot so the SQL literal parses whatever the client locale.
                Dim tasssoEuro As Decimal = (rrcd0.Fields("Tasso").Value * 1000000) / 1000000
                sql = "update  cambi set tasso = " & Replace(tasssoEuro, ",", ".")
                sql = sql & vbCrLf & " where "
                sql = sql & vbCrLf & " idValuta= " & rrcd3.Fields("IdValuta").Value
                sql = sql & vbCrLf & " and "
                sql = sql & vbCrLf & " idprogetto=" & rrcd3.Fields("id").Value
                sql = sql & vbCrLf & " and "
                sql = sql & vbCrLf & " inizio = "
                ' Style 102 of CONVERT reads year, month, day. The parts are concatenated without
                ' zero padding, e.g. a month of 3 gives "-3-".
                sql = sql & vbCrLf & " CONVERT(DATETIME, '" & Year(rrcd0.Fields("Inizio").Value) & "-" & Month(rrcd0.Fields("Inizio").Value) & "-" & Day(rrcd0.Fields("Inizio").Value) & "', 102) "
                cn.Execute(sql)


                sql = "select * from   cambi "
                sql = sql & vbCrLf & " where "
                sql = sql & vbCrLf & " idValuta= " & rrcd3.Fields("IdValuta").Value
                sql = sql & vbCrLf & " and "
                sql = sql & vbCrLf & " idprogetto=" & rrcd3.Fields("id").Value
                sql = sql & vbCrLf & " and "
                sql = sql & vbCrLf & " inizio = "
                sql = sql & vbCrLf & " CONVERT(DATETIME, '" & Year(rrcd0.Fields("Inizio").Value) & "-" & Month(rrcd0.Fields("Inizio").Value) & "-" & Day(rrcd0.Fields("Inizio").Value) & "', 102) "
                rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                With rrcd1
                    ' A missing cambi row is created, and only then is TassoCalcolato set, so
                    ' later runs leave that field unchanged on existing rows.
                    If .EOF Then
                        .AddNew()
                        .Fields("TassoCalcolato").Value = rrcd0.Fields("Tasso").Value
                    End If
                    .Fields("IdValuta").Value = rrcd3.Fields("IdValuta").Value
                    .Fields("Inizio").Value = rrcd0.Fields("Inizio").Value
                    ' Each period ends on the last day of its start month: day 0 of the following
                    ' month.
                    .Fields("Fine").Value = DateSerial(Year(rrcd0.Fields("Inizio").Value), Month(rrcd0.Fields("Inizio").Value) + 1, 0)
                    .Fields("Tasso").Value = rrcd0.Fields("Tasso").Value
                    .Fields("idprogetto").Value = rrcd3.Fields("id").Value
                    .Fields("idsede").Value = rrcd3.Fields("idsede").Value
                    .Update()

                End With

                rrcd1.Close()
                Passo_attuale = Passo_attuale + Passi
                If Passo_attuale > ProgressBar1.Maximum Then Passo_attuale = ProgressBar1.Maximum
                ProgressBar1.Value = Passo_attuale
                rrcd0.MoveNext()

            Loop

            ' Whatever rows carry the latest end date for this project and currency get a fixed
            ' far end date, so the last rate stays open-ended.
            sql = "select "
            sql = sql & vbCrLf & " max(fine) as maxFine "
            sql = sql & vbCrLf & " from "
            sql = sql & vbCrLf & " cambi "
            sql = sql & vbCrLf & " where "
            sql = sql & vbCrLf & " idprogetto = " & rrcd3.Fields("id").Value
            sql = sql & vbCrLf & " and "
            sql = sql & vbCrLf & " idValuta = " & rrcd3.Fields("IdValuta").Value
            rrcd11.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

            With rrcd11
                On Error Resume Next

                If Not IsNt(rrcd11.Fields("maxfine").Value) Then

                    sql = "update  cambi set Fine = "
                    sql = sql & vbCrLf & " CONVERT(DATETIME, '2025-12-31', 102) "
                    sql = sql & vbCrLf & " where "
                    sql = sql & vbCrLf & " idValuta= " & rrcd3.Fields("IdValuta").Value
                    sql = sql & vbCrLf & " and "
                    sql = sql & vbCrLf & " idprogetto=" & rrcd3.Fields("id").Value
                    sql = sql & vbCrLf & " and "
                    sql = sql & vbCrLf & " fine = "
                    sql = sql & vbCrLf & " CONVERT(DATETIME, '"
                    sql = sql & Year(rrcd11.Fields("maxfine").Value)
                    sql = sql & "-"
                    sql = sql & Month(rrcd11.Fields("maxfine").Value)
                    sql = sql & "-"
                    sql = sql & Day(rrcd11.Fields("maxfine").Value)
                    sql = sql & "', 102) "

                    cn.Execute(sql)
                End If
                .Close()
            End With
            ' Same idea for the earliest start date, moved back to a fixed early date. The alias
            ' maxFine is reused here for min(inizio).
            sql = "select "
            sql = sql & vbCrLf & " min(inizio) as maxFine "
            sql = sql & vbCrLf & " from "
            sql = sql & vbCrLf & " cambi "
            sql = sql & vbCrLf & " where "
            sql = sql & vbCrLf & " idprogetto = " & rrcd3.Fields("id").Value
            sql = sql & vbCrLf & " and "
            sql = sql & vbCrLf & " idValuta = " & rrcd3.Fields("IdValuta").Value
            rrcd11.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            With rrcd11
                On Error Resume Next
                If Not IsNt(rrcd11.Fields("maxfine").Value) Then
                    sql = "update  cambi set inizio = "
                    sql = sql & vbCrLf & " CONVERT(DATETIME, '2000-01-01', 102) "
                    sql = sql & vbCrLf & " where "
                    sql = sql & vbCrLf & " idValuta= " & rrcd3.Fields("IdValuta").Value
                    sql = sql & vbCrLf & " and "
                    sql = sql & vbCrLf & " idprogetto=" & rrcd3.Fields("id").Value
                    sql = sql & vbCrLf & " and "
                    sql = sql & vbCrLf & " inizio = "
                    sql = sql & vbCrLf & " CONVERT(DATETIME, '"
                    sql = sql & Year(rrcd11.Fields("maxfine").Value)
                    sql = sql & "-"
                    sql = sql & Month(rrcd11.Fields("maxfine").Value)
                    sql = sql & "-"
                    sql = sql & Day(rrcd11.Fields("maxfine").Value)
                    sql = sql & "', 102) "

                    cn.Execute(sql)

                End If
                .Close()
            End With

            rrcd0.Close()
' Skipped currencies jump here before rrcd0 is opened, so rrcd0.Close above only runs for
' currencies that were queried.
SaltaVal:
            rrcd3.MoveNext()

        Loop
        Close_rrcd()
        ProgressBar1.Visible = False
        Me.Close()

    End Sub

    ''' <summary>
    ''' Translates the labels and clears blank ISO codes in stati. It then proposes as start date
    ''' the first day of the month after the latest CambiUic start.
    ''' </summary>
    Private Sub CambiUicImportaCsv_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        TraduciFormCambiUicImportaCsv()

        EseguiSqlComm("update stati set isoValuta = null where isoValuta = ' '")

        On Error Resume Next

        Cursor = System.Windows.Forms.Cursors.AppStarting


        TblInput = "SELECT  "

        TblInput = TblInput + " max(CambiUic.inizio) as inizio"

        TblInput = TblInput + " FROM "
        TblInput = TblInput + " CambiUic"

        rrcd1.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        If Not rrcd1.EOF And Not IsNt(rrcd1.Fields("Inizio").Value) Then
            Dim aDta As Date
            ' First the last day of the latest start month, then day 1 of the month after it.
            ' Example: a latest start in month 11 gives day 1 of month 12, and month 12 rolls over
            ' to January of the next year.
            aDta = DateSerial(Year(rrcd1.Fields("Inizio").Value), Month(rrcd1.Fields("Inizio").Value) + 1, 0)
            aDta = DateSerial(Year(aDta), Month(aDta) + 1, 1)
            Inizio.Text = aDta
        End If

        rrcd1.Close()

        Me.Cursor = System.Windows.Forms.Cursors.Default

    End Sub

    ''' <summary>
    ''' Reloads the whole staging table into DataGrid1 through a command on cs and a BindingSource.
    ''' Columns keep the table's names Col001 to Col007, which the column boxes look up by name.
    ''' </summary>
    Private Sub Ridimensiona()

        On Error Resume Next

        sql = "SELECT  * from InforEuro" & ApriDbsede.NomePc


        Apri_Cs()

        Dim Dt As New DataTable

        Command = cs.CreateCommand
        Command.CommandText = sql
        StringaExportDataGrid1 = Command.CommandText
        Dt.Clear()
        Dt.Load(Command.ExecuteReader)
        Command.Dispose()

        DataGrid1.InitializeLifetimeService()

        Dim Dv As New BindingSource(Dt, Nothing)

        DataGrid1.ReadOnly = False

        DataGrid1.DataSource = Dv

        If DataGrid1.DataSource IsNot Nothing Then
            For Each c As DataGridViewColumn In DataGrid1.Columns
                ' Each header cell is wrapped in an auto-filter header cell, so the user can
                ' filter the staging rows before picking the current row.
                c.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(c.HeaderCell)
                c.DefaultCellStyle.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.2!, System.Drawing.GraphicsUnit.Pixel)
            Next

        End If

        DataGrid1.RowTemplate.Height = 19

        Cs_close(cs, Command)

        DataGrid1.ReadOnly = True
        On Error Resume Next
        ' The first column (Col001) is hidden; every column is read-only and 90 pixels wide.
        DataGrid1.Columns(0).Visible = False

        For i = 0 To DataGrid1.Columns.Count - 1
            DataGrid1.Columns(i).ReadOnly = True
        Next

        On Error Resume Next
        For i = 0 To DataGrid1.Columns.Count - 1
            DataGrid1.Columns(i).ReadOnly = True
            DataGrid1.Columns(i).Width = 90
        Next i

    End Sub

    ''' <summary>
    ''' Clears the key, currency and both dates; C_Valuta receives the number 0, stored as the text
    ''' "0".
    ''' </summary>
    Private Sub Azzera()

        C_cambio = 0
        C_Valuta = 0
        Inizio.Text = ""
        Fine.Text = ""
        On Error Resume Next

    End Sub

    ''' <summary>
    ''' Writes ISO code and dates into CambiUic. A date that is not valid sets the shared Errore
    ''' flag and nothing is saved. After saving, the key is reset and the grid reloaded.
    ''' </summary>
    Private Sub Salvataggio()

        If Not IsDate(Inizio.Text) Then
            Risposta = MsgBox(S_WrongDate, MsgBoxStyle.Critical)
            Errore = True
            Exit Sub
        End If
        If Not IsDate(Fine.Text) Then
            Risposta = MsgBox(S_WrongDate, MsgBoxStyle.Critical)
            Errore = True
            Exit Sub
        End If

        If IsNt(C_cambio) Then
            TblInput = "select * from CambiUic  "
            rrcd1.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            rrcd1.AddNew()
        Else
            TblInput = "select * from CambiUic  where IdAutoNumber=" & C_cambio
            rrcd1.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            rrcd1.MoveFirst()
        End If

        On Error Resume Next
        rrcd1.Fields("IsoValuta").Value = C_Valuta
        rrcd1.Fields("Inizio").Value = Inizio.Text
        rrcd1.Fields("Fine").Value = Fine.Text
        rrcd1.Update()

        Close_rrcd()

        C_cambio = 0

        Ridimensiona()

    End Sub

    ''' <summary>
    ''' Errors are ignored so Back_Form still runs when Close_rrcd fails.
    ''' </summary>
    Private Sub CambiUicImportaCsv_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        On Error Resume Next
        Close_rrcd()
        Back_Form()

    End Sub

    ''' <summary>
    ''' The whole text is selected so typing replaces the date.
    ''' </summary>
    Private Sub Inizio_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Inizio.Enter

        With Inizio
            .Select(0, Len(.Text))
        End With

    End Sub

    Private Sub Inizio_KeyPress(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Inizio.KeyPress

        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        ' Enter or Tab both move on to the end date.
        If KeyAscii = 13 Or KeyAscii = 9 Then

            eventArgs.Handled = True
            Fine.Focus()

        End If

    End Sub

    ''' <summary>
    ''' Like Fine_Leave but without an order check, since the end date is compared when it is left.
    ''' </summary>
    Private Sub Inizio_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Inizio.Leave

        Val_Data = Inizio.Text
        Formatta_data(Val_Data, valida)

        If Not valida And Not IsNt(Val_Data) Then

            Inizio.SelectionStart = 0
            Inizio.SelectionLength = Len(Inizio.Text)
            Inizio.Focus()

        ElseIf valida Then
            Inizio.Text = Val_Data
        End If

    End Sub

    ''' <summary>
    ''' F12 resets the template and every existing row to the 19-pixel height used by Ridimensiona.
    ''' </summary>
    Private Sub DataGrid2_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs)
        On Error Resume Next
        If DataGrid1 Is Nothing Then Exit Sub
        Select Case eventArgs.KeyCode
            Case System.Windows.Forms.Keys.F12
                DataGrid1.RowTemplate.Height = 19
                For Each r As DataGridViewRow In DataGrid1.Rows
                    r.Height = 19
                Next

        End Select

    End Sub

    ''' <summary>
    ''' Asks for the CSV file first. Without a file name the form closes; otherwise ContaColonne
    ''' imports the file, the grid shows the staging table and focus goes to the start date with its
    ''' text selected.
    ''' </summary>
    Private Sub CambiUicImportaCsv_Shown(sender As Object, e As System.EventArgs) Handles Me.Shown

        Dim fname As String

        CommonDialog1Open.Filter = "Text files | *.csv"
        CommonDialog1Open.ShowDialog()
        If Not IsNt(CommonDialog1Open.FileName) Then
            With CommonDialog1Open
                fname = .FileName
                ContaColonne(fname)
                .FileName = fname
            End With
        Else
            Me.Close()
            Exit Sub
        End If
        Cursor = System.Windows.Forms.Cursors.AppStarting
        Cursor = System.Windows.Forms.Cursors.Default


        Inizio.Focus()

        AggiornaValutaStato()

        On Error Resume Next
        Ridimensiona()
        Inizio.Focus()
        Inizio.SelectionStart = 0
        Inizio.SelectionLength = Len(Inizio.Text)

    End Sub

    ''' <summary>
    ''' Sets the label texts for Id_LinguaClient: EN, ES, PO and FR have their own texts and any
    ''' other value gets Italian.
    ''' </summary>
    Private Sub TraduciFormCambiUicImportaCsv()

        On Error Resume Next

        Select Case Id_LinguaClient

            Case "EN"
                Label1.Text = "Column Number for Iso"
                Label2.Text = "Column Number for Rate"
                Label25.Text = "Monthly Official Rates"
                Label3.Text = "From"
                Label4.Text = "To"

            Case "ES"  '!!!ItaIngSpa
                Label1.Text = "Nr de columnas para Iso"
                Label2.Text = "Número de columnas para Tarifa"
                Label25.Text = "Tabla CO Mensual"
                Label3.Text = "Del"
                Label4.Text = "A"

            Case "PO" '!!!Portuguese
                Label1.Text = "Número Coluna Iso"
                Label2.Text = "Nr. Coluna taxa"
                Label25.Text = "Tabela CO Mensal"
                Label3.Text = "De"
                Label4.Text = "A"

            Case "FR" '!!!French
                Label1.Text = "Nombre colonne Taux Iso"
                Label2.Text = "Nombre col. Taux de Change"
                Label25.Text = "Tableau CO mensuel"
                Label3.Text = "De"
                Label4.Text = "Un"

            Case Else
                Label1.Text = "Numero Colonna Iso Valuta"
                Label2.Text = "Numero Colonna Tasso Cambio"
                Label25.Text = "Tabella Banca d'Italia Mensile"
                Label3.Text = "Dal"
                Label4.Text = "Al"
        End Select

    End Sub

End Class
