' Sums an account's or a supplier's movements under the current filters and shows the two
' balances, and also handles the date boxes, Excel export, resizing and closing. Calcola_totali
' builds one SUM query over PartitaDoppia from filter values held outside it (Id_Fornitore,
' Id_conto, Id_FiltraP, C_Badge, Id_FiltraC, Id_FiltraA, Id_FiltraI, C_Valuta), the two date boxes
' and the search box. It opens the query on rrcd2 over cn and writes deposits minus withdrawals
' into s_euro and s_locale. Closing the form clears the three office filters, then removes this
' computer's TempLgg rows and TempMov table before Back_Form runs.
Option Strict Off
Option Explicit On
Imports ADODB
Partial Friend Class Movimenti_conto_1_14
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Both boxes are set to 0.00 first, so an early exit leaves zeros, not old totals. Example: a
    ''' EuroDepositi sum of 1500 and a EuroPrelievi sum of 400 give Saldo_euro 1100, shown with two
    ''' decimals.
    ''' </summary>
    Private Sub Calcola_totali()
        'Totali

        On Error GoTo Errore_totali
        s_euro.Text = FormatNumber(0, 2)
        s_locale.Text = FormatNumber(0, 2)


        ' When IsNt holds for the grid's row count, no query runs and both totals stay at 0.00.
        If IsNt(DataGrid1.Rows.Count) Then Exit Sub

        Ricevuto_euro = 0
        Pagato_euro = 0

        Ricevuto_locale = 0 '13/05/2005
        Pagato_locale = 0

        Saldo_euro = 0
        Saldo_locale = 0
        ' The SELECT lists only aggregates, so the recordset returns a single row.
        sql = " SELECT  "
        sql = sql & vbCrLf & " sum(P.ImportoDepositi) as ImportoDepositi, "
        sql = sql & vbCrLf & " sum(P.ImportoPrelievi) as importoprelievi," '13/05/2005 controvalore 06/12/2004

        '14/03/2005
        sql = sql & vbCrLf & " sum( P.EuroDepositi) as Eurodepositi,"
        sql = sql & vbCrLf & " sum( P.EuroPrelievi) as Europrelievi"


        sql = sql & vbCrLf & " FROM "


        sql = sql & vbCrLf & " PartitaDoppia AS P "

        sql = sql & vbCrLf & " LEFT JOIN Valute AS V ON P.IdValuta = V.Id"
        sql = sql & vbCrLf & " LEFT JOIN Progetti  ON P.idprogettorendiconto = Progetti.ID "
        sql = sql & vbCrLf & " LEFT JOIN ElencoSedi AS E ON P.IdSede = E.IdSede "

        sql = sql & vbCrLf & " LEFT JOIN ElencoSedi AS SA ON P.IdSedeamm = SA.IdSede "


        ' A supplier filter replaces the account filter; the two are never combined.
        If Not IsNt(Id_Fornitore) Then
            sql = sql & vbCrLf & " where ("
            ' Only rows dated strictly after DataStartElaborazione are summed, whatever the date
            ' boxes hold.
            sql = sql & vbCrLf & " P.datatransazione > " & DataStartElaborazione()
            sql = sql & vbCrLf & " and "
            sql = sql & vbCrLf & " (P.idcontatto=" & Id_Fornitore

        Else
            sql = sql & vbCrLf & " where ("
            sql = sql & vbCrLf & " P.datatransazione > " & DataStartElaborazione()
            sql = sql & vbCrLf & " and ("
            sql = sql & vbCrLf & " P.idconto=" & Id_conto

        End If

        ' This closes the bracket opened with the account or supplier condition. The bracket
        ' opened right after WHERE stays open through the date filters.
        sql = sql & vbCrLf & " ) "

        'filtro di progetto
        If Not IsNt(Id_FiltraP) Then
            sql = sql & vbCrLf & " and "
            sql = sql & vbCrLf & "( idprogettorendiconto = "
            sql = sql & Id_FiltraP
            sql = sql & vbCrLf & " ) "

        End If
        'filtro di badge
        If Not IsNt(C_Badge) Then
            sql = sql & vbCrLf & " and "
            ' C_Badge goes into LIKE unchanged, so any % or _ in it acts as a wildcard.
            sql = sql & vbCrLf & "( P.badge like '"
            sql = sql & C_Badge
            sql = sql & "' ) "

        End If

        If Not IsNt(Id_FiltraC) Then
            sql = sql & vbCrLf & " and "
            sql = sql & vbCrLf & "( idsedecompetenza = "
            sql = sql & Id_FiltraC
            sql = sql & vbCrLf & " ) "

        End If

        If Not IsNt(Id_FiltraA) Then
            sql = sql & vbCrLf & " and "
            sql = sql & vbCrLf & "( idsedeamm = "
            sql = sql & Id_FiltraA
            sql = sql & vbCrLf & " ) "

        End If

        '04/12/2006 Id_FiltraI
        If Not IsNt(Id_FiltraI) Then
            sql = sql & vbCrLf & " and "
            sql = sql & vbCrLf & "( P.idsede = "
            sql = sql & Id_FiltraI
            sql = sql & vbCrLf & " ) "

        End If

        If Not IsNt(C_Valuta) Then
            sql = sql & vbCrLf & " and "
            sql = sql & vbCrLf & "( idValuta = " & C_Valuta
            sql = sql & vbCrLf & " ) "

        End If

        ' With a start date only, rows must be strictly after MaggioreStringaData of it. With both
        ' dates, BETWEEN includes both ends. With an end date only, rows must be strictly before
        ' MinoreStringaData of it. With neither, only the DataStartElaborazione limit applies.
        If Not IsNt(DataInizio.Text) And IsNt(DataFine.Text) Then
            sql = sql & vbCrLf & " and "
            sql = sql & vbCrLf & "( datatransazione > " & MaggioreStringaData(DataInizio.Text) & ")"
        ElseIf Not IsNt(DataInizio.Text) And Not IsNt(DataFine.Text) Then
            sql = sql & vbCrLf & " and "
            sql = sql & vbCrLf & "( datatransazione  between"
            sql = sql & StringaData(DataInizio.Text)
            sql = sql & vbCrLf & "  and "
            sql = sql & StringaData(DataFine.Text)
            sql = sql & vbCrLf & " ) "
        ElseIf Not IsNt(DataFine.Text) Then
            sql = sql & vbCrLf & " and "
            sql = sql & vbCrLf & "( datatransazione < " & MinoreStringaData(DataFine.Text) & ")"
        End If

        ' This closes the bracket opened after WHERE, so the text search below is joined with AND
        ' outside it.
        sql = sql & vbCrLf & ") "
        'filtro
        If Not IsNt(Text1.Text) Then

            ' Each listed punctuation character becomes the % wildcard. For example, "A-12.3" is
            ' searched as "A%12%3" and matches any text between those parts.
            ApriDbSede.Stringa = Text1.Text
            ApriDbSede.Stringa = Replace(ApriDbSede.Stringa, ",", "%")
            ApriDbSede.Stringa = Replace(ApriDbSede.Stringa, "!", "%")
            ApriDbSede.Stringa = Replace(ApriDbSede.Stringa, "\", "%")
            ApriDbSede.Stringa = Replace(ApriDbSede.Stringa, Chr(34), "%")
            ApriDbSede.Stringa = Replace(ApriDbSede.Stringa, "£", "%")
            ApriDbSede.Stringa = Replace(ApriDbSede.Stringa, "$", "%")
            ApriDbSede.Stringa = Replace(ApriDbSede.Stringa, "&", "%")
            ApriDbSede.Stringa = Replace(ApriDbSede.Stringa, "/", "%")
            ApriDbSede.Stringa = Replace(ApriDbSede.Stringa, "(", "%")
            ApriDbSede.Stringa = Replace(ApriDbSede.Stringa, ")", "%")
            ApriDbSede.Stringa = Replace(ApriDbSede.Stringa, "=", "%")
            ApriDbSede.Stringa = Replace(ApriDbSede.Stringa, "?", "%")
            ApriDbSede.Stringa = Replace(ApriDbSede.Stringa, "^", "%")
            ApriDbSede.Stringa = Replace(ApriDbSede.Stringa, "'", "%")
            ApriDbSede.Stringa = Replace(ApriDbSede.Stringa, "*", "%")
            ApriDbSede.Stringa = Replace(ApriDbSede.Stringa, "+", "%")
            ApriDbSede.Stringa = Replace(ApriDbSede.Stringa, "[", "%")
            ApriDbSede.Stringa = Replace(ApriDbSede.Stringa, "]", "%")
            ApriDbSede.Stringa = Replace(ApriDbSede.Stringa, "#", "%")
            ApriDbSede.Stringa = Replace(ApriDbSede.Stringa, "@", "%")
            ApriDbSede.Stringa = Replace(ApriDbSede.Stringa, "§", "%")
            ApriDbSede.Stringa = Replace(ApriDbSede.Stringa, ".", "%")
            ApriDbSede.Stringa = Replace(ApriDbSede.Stringa, ",", "%")
            ApriDbSede.Stringa = Replace(ApriDbSede.Stringa, ";", "%")
            ApriDbSede.Stringa = Replace(ApriDbSede.Stringa, ":", "%")
            ApriDbSede.Stringa = Replace(ApriDbSede.Stringa, "-", "%")


            sql = sql & vbCrLf & " and (  "
            sql = sql & vbCrLf & " p.description like  '%" & ApriDbSede.Stringa & "%'"
            sql = sql & vbCrLf & " or "
            ' The badge match uses the raw search text with quotes doubled, not the wildcard form
            ' used for description and Ref_Nr.
            sql = sql & vbCrLf & " p.Ref_Nr like  '%" & ApriDbSede.Stringa & "%' or P.badge like '%" & Replace(Text1.Text, "'", "''") & "%'" '11/09/2007
            sql = sql & vbCrLf & " ) "
        End If


        ' The exact match on P_Badge is added only when TreatForms.IsLd returns True for
        ' "movimentiBadge_filtra".
        If TreatForms.IsLd("movimentiBadge_filtra") Then
            'filtro  badge 27/02/2016
            If Not IsNt(P_Badge) Then
                sql = sql & vbCrLf & " and "
                sql = sql & vbCrLf & " ( p.badge = '"
                sql = sql & Replace(P_Badge, "'", "''")
                sql = sql & "' "
                sql = sql & vbCrLf & ") "
            End If
            'fine
        End If


        ' rrcd2 is opened and closed within this method. The error handler also closes it when it
        ' is still open, so the next call can open it again.
        rrcd2.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If Not rrcd2.EOF() Then


            ' A SUM over no matching rows yields NULL, and these checks keep such a field out of
            ' the totals.
            If Not IsNt(rrcd2.Fields("eurodepositi").Value) Then
                Ricevuto_euro = Ricevuto_euro + rrcd2.Fields("eurodepositi").Value

            End If
            'END 14/03/2005
            If Not IsNt(rrcd2.Fields("europrelievi").Value) Then
                Pagato_euro = Pagato_euro + rrcd2.Fields("europrelievi").Value '13/05/2005

            End If

            '13/05/2005 Controvalore
            If Not IsNt(rrcd2.Fields("importodepositi").Value) Then
                Ricevuto_locale = Ricevuto_locale + rrcd2.Fields("importodepositi").Value '13/05/2005
            End If

            If Not IsNt(rrcd2.Fields("importoprelievi").Value) Then
                Pagato_locale = Pagato_locale + rrcd2.Fields("importoprelievi").Value '13/05/2005
            End If
        End If
        rrcd2.Close()
        '13/05/2005 end

        Saldo_euro = Ricevuto_euro - Pagato_euro
        Saldo_locale = Ricevuto_locale - Pagato_locale

        s_euro.Text = FormatNumber(Saldo_euro, 2)
        s_locale.Text = FormatNumber(Saldo_locale, 2)
        Exit Sub
' On any error both boxes are blanked rather than zeroed, so a failed calculation cannot be
' mistaken for a zero balance.
Errore_totali:
        If rrcd2.State <> ObjectStateEnum.adStateClosed Then rrcd2.Close()
        s_euro.Text = ""
        s_locale.Text = ""
        MsgBox(Err.Description, MsgBoxStyle.Exclamation)




    End Sub

    ''' <summary>
    ''' Enter on a valid date moves it one day forward, with DateSerial carrying a month-end
    ''' overflow into the next month. Empty or invalid input is left as typed.
    ''' </summary>
    Private Sub Datafine_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DataFine.KeyPress
        Dim Keyascii As Short = Asc(eventArgs.KeyChar)
        Dim Ok_Data As Boolean
        If Keyascii = 13 Then
            '20/05/2006
            If IsNt(DataFine.Text) Then
                On Error Resume Next
            Else
                Formatta_data(DataFine.Text, Ok_Data)
                If Ok_Data = False Then
                    On Error Resume Next
                Else

                    DataFine.Text = DateSerial(Year(DataFine.Text), Month(DataFine.Text), Day(DataFine.Text) + 1)
                End If
            End If

            ' Ridimensiona runs after Enter whether the date was empty, invalid or valid.
            Ridimensiona()
        End If

        eventArgs.KeyChar = Chr(Keyascii)
        If Keyascii = 0 Then
            eventArgs.Handled = True
        End If

    End Sub

    Private Sub DataFine_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataFine.Enter
        With DataFine
            .Select(0, Len(.Text))
        End With
    End Sub

    Private Sub DataReport_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataReport.Enter
        With Me.DataReport
        End With
        With Me.DataReport
            .Select(0, Len(.Text))
        End With

    End Sub

    ''' <summary>
    ''' On Enter, a valid date enables Command9 and moves focus to it, an invalid date keeps focus
    ''' in the box, and an empty box does nothing.
    ''' </summary>
    Private Sub DataReport_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DataReport.KeyPress
        Dim Keyascii As Short = Asc(eventArgs.KeyChar)
        Dim OKData As Boolean

        If Keyascii = 13 Then
            If IsNt(DataReport.Text) Then
            Else
                Formatta_data((DataReport.Text), OKData)
                If OKData = False Then
                    DataReport.Focus()
                Else
                    Command9.Enabled = True
                    Command9.Focus()
                End If
            End If
        End If

        eventArgs.KeyChar = Chr(Keyascii)
        If Keyascii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    Private Sub DataGrid1_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DataGrid1.DoubleClick

        If IsNt(DataGrid1.Rows.Count) Then Exit Sub
        ' The row is chosen by C_rig, not by the clicked cell. The transaction id and number,
        ' joined by one space, are left in ApriDbSede.Stringa.
        ApriDbSede.Stringa = DataGrid1.Rows(C_rig).Cells("idtransazione").Value & " " & DataGrid1.Rows(C_rig).Cells("numerotransazione").Value


    End Sub

    ''' <summary>
    ''' The grid is selected and copied through the clipboard, which replaces its previous contents,
    ''' then pasted at A1 of the ExpForm sheet. The cells are then fitted, and column A is removed
    ''' before the workbook is saved under the form's name.
    ''' </summary>
    Private Sub EsportaInExcel()

        If DataGrid1 Is Nothing Then Exit Sub
        Dim KK As String

        GetExcel(NomeFolderTemp & "\ExpForm.xlsx")
        MyXl.Application.Visible = True
        FocusSheet("ExpForm")

        DataGrid1.SelectAll()

        'Copy Contents of DataGrid to Clipboard
        Clipboard.SetDataObject(DataGrid1.GetClipboardContent())

        'Paste from Clipboard to Worksheet
        xlSheet.Range("A1").Activate()
        xlSheet.Paste()

        'AutoFit Columns
        xlSheet.Cells.Select()
        xlSheet.Cells.RowHeight = 14.4
        xlSheet.Cells.EntireColumn.AutoFit()
        xlSheet.Cells.EntireRow.AutoFit()


        xlSheet.Columns("A:A").Select()
        ' Deleting column A shifts every pasted column one place to the left.
        MyXl.Selection.Delete(Shift:=Microsoft.Office.Interop.Excel.XlDirection.xlToLeft)
        KK = Me.Name

        SalvaXls(KK)

    End Sub

    ''' <summary>
    ''' The grid follows the form size with fixed margins, and any error from these assignments is
    ''' ignored.
    ''' </summary>
    Private Sub Movimenti_conto_1_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Resize
        On Error Resume Next
        DataGrid1.Width = Me.Width - 20
        DataGrid1.Height = Me.Height - 300
        Label21.Width = Me.Width
        Label21.SetBounds((0), (0), (Me.Width), (0), Windows.Forms.BoundsSpecified.X Or Windows.Forms.BoundsSpecified.Y Or Windows.Forms.BoundsSpecified.Width)

    End Sub

    ''' <summary>
    ''' The three office filters are cleared so the next opening of the form starts without them.
    ''' Cancel is written back unchanged, so closing is never blocked here.
    ''' </summary>
    Private Sub Movimenti_conto_1_FormClosing(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Dim Cancel As Boolean = eventArgs.Cancel
        Dim UnloadMode As System.Windows.Forms.CloseReason = eventArgs.CloseReason
        Id_FiltraI = 0 '04/12/2006 Id_FiltraI
        Id_FiltraC = 0
        Id_FiltraA = 0
        eventArgs.Cancel = Cancel
    End Sub

    ''' <summary>
    ''' The table names carry NomePc, so only this computer's temporary data is removed. Errors are
    ''' ignored, so a missing table does not stop Back_Form.
    ''' </summary>
    Private Sub Movimenti_conto_1_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        On Error Resume Next
        EseguiSqlComm("delete  from TempLgg" & NomePc & " ")
        sql = "Drop TABLE [TempMov" & NomePc & "]"
        '08/06/2006
        cn.Execute(sql)


        Back_Form()
    End Sub

End Class
