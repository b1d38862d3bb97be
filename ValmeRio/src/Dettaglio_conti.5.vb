' Edits a per-computer temporary accounts table (tempConti followed by NomePc) over an ADODB
' connection, with form-level state such as Id_temp_conti, C_gruppocoge, C_livello, NumeroConto
' and the recordsets rrcd0, rrcd1 and rrcd20 shared between handlers. Id_temp_conti sets the mode:
' zero means the next save adds a row, a nonzero value means the row with that idautonumber is
' edited. The usual flow is that entering Number proposes a number, Enter in Number builds the
' "category.number" code, entering Nomeconto checks that code for duplicates, and Salvataggio
' validates and writes the row. AggiornaConti lets the final step go ahead only when no account is
' left without a chart-of-accounts group.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System
Imports System.IO
Imports ADODB
Partial Friend Class Dettaglio_conti
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Looks for rows with no group. If any exist, it disables Command2 on ImportaBudgetDaXls (when
    ''' IsLd reports it) and saves nothing. Otherwise it asks the user and calls AggiornaBLines only
    ''' on Yes. Both paths end at Avanti.
    ''' </summary>
    Private Sub AggiornaConti()


        Me.Cursor = Cursors.AppStarting
        Close_rrcd()
        'Controlla sui budget non ancora assegnati se sono inseriti tutti
        sql = "select *  from tempConti" & NomePc
        ' Codes ending in ".0" are exempt. For example, "3.0" is skipped, while "3.10" or "3.01"
        ' with a null idgruppocoge is found and blocks the save.
        sql = sql & vbCrLf & " WHERE (idgruppocoge = 0 or idgruppocoge is null) and not contoreport like '%.0'"
        ' The ADODB arguments 1 and 2 are a keyset cursor with pessimistic locking. The same pair
        ' is used by the other recordset opens here, except rrcd20.
        rrcd1.Open(sql, cn, 1, 2)
        If Not rrcd1.EOF Then
            If IsLd("importabudgetdaxls") Then ImportaBudgetDaXls.Command2.Enabled = False
            rrcd1.Close()
        Else
            rrcd1.Close()

            If MsgBox(S_Salvo, vbQuestion + vbYesNo) = vbNo Then
                ' Answering No jumps past AggiornaBLines but still runs the reset of N_transizione
                ' and the cursor below.
                GoTo Avanti
            End If
            AggiornaBLines()
            Me.Cursor = Cursors.Default
        End If

Avanti:
        N_transizione = 0
        ' From here errors are ignored, so the cursor is always put back to Default even if
        ' closing fails.
        On Error Resume Next
        Close_rrcd()
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub Command3_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command3.Click
        ' Zeroing Id_temp_conti before Azzera puts the form in new-row mode, so the next
        ' Salvataggio adds a record.
        Id_temp_conti = 0
        Azzera()
        DCTipoConto.Focus()
    End Sub

    Private Sub Command100_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command100.Click
        Ridimensiona()
        Azzera()
    End Sub

    ''' <summary>
    ''' Switches to new-row mode and proposes a number one above the highest already used in the
    ''' conti table for this project and category. For example, a max of 7 gives "8". With no rows
    ''' the max is null, IsNumeric fails and Number is left empty.
    ''' </summary>
    Private Sub Command5_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command5.Click


        Visualizza()
        Id_temp_conti = 0
        C_Conto = 0
        TblInput = " select max(number) as numero from conti where idprogetto = " & Id_Progetto

        ' Single quotes are doubled so a category containing an apostrophe still forms a valid SQL
        ' literal. The other queries built from Category1 or BudgetItem do the same.
        TblInput = TblInput & " and Category = '" & Replace(Category1.Text, "'", "''") & "'"

        rrcd0.Open(TblInput, cn, 1, 2)
        If (Not rrcd0.EOF) Then

            If IsNumeric(rrcd0.Fields("numero").Value) Then
                Number.Text = rrcd0.Fields("numero").Value + 1
            Else
                Number.Text = ""
            End If

        End If
        rrcd0.Close()
        DCTipoConto.Focus()

        If IsNt(Number.Text) Then Exit Sub


    End Sub

    Private Sub DataGrid1_DblClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataGrid1.DoubleClick

        If IsNt(DataGrid1.Rows.Count) Then Exit Sub
        On Error Resume Next
        ' The scroll position and current row index go into shared fields. Because of Resume Next,
        ' if there is no current row the error is skipped and PosDgv1 keeps its previous value.
        PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
        PosDgv1 = DataGrid1.CurrentRow.Index
        If IsNt(DataGrid1.Rows.Count) Then Exit Sub
        Visualizza()

        DCTipoConto.Focus()


    End Sub
    Private Sub DataGrid1_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataGrid1.KeyUp
        On Error Resume Next
        If DataGrid1 Is Nothing Then Exit Sub
        If (eventArgs.KeyCode = System.Windows.Forms.Keys.F12) Then

            ' F12 puts the height of the rows shown, and of rows created later, back to 19.
            DataGrid1.RowTemplate.Height = 19
            For Each r As DataGridViewRow In DataGrid1.Rows
                r.Height = 19
            Next
        Else
        End If

    End Sub

    Private Sub DataGrid2_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataGrid2.KeyUp
        On Error Resume Next
        If DataGrid2 Is Nothing Then Exit Sub
        If (eventArgs.KeyCode = System.Windows.Forms.Keys.F12) Then
            DataGrid2.RowTemplate.Height = 19
            For Each r As DataGridViewRow In DataGrid2.Rows
                r.Height = 19
            Next
        Else
        End If


    End Sub
    ''' <summary>
    ''' Loads the title level of the double-clicked row into C_Riga before calling
    ''' VisualizzaLivello.
    ''' </summary>
    Private Sub DataGrid2_DblClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataGrid2.DoubleClick


        If IsNt(DataGrid2.Rows.Count) Then Exit Sub
        On Error Resume Next
        PosStart2 = DataGrid2.FirstDisplayedScrollingRowIndex
        PosDgv2 = DataGrid2.CurrentRow.Index
        If IsNt(DataGrid2.Rows.Count) Then Exit Sub
        ' C_Riga is cleared first, so a row whose IdTitolo is empty leaves it at zero rather than
        ' at the id of a previously chosen row.
        C_Riga = 0
        If IsNt(DataGrid2.Rows(PosDgv2).Cells("IdTitolo").Value) Then Exit Sub

        C_Riga = DataGrid2.Rows(PosDgv2).Cells("IdTitolo").Value
        VisualizzaLivello()

        T1.Focus()
    End Sub

    ''' <summary>
    ''' Builds BudgetItem as category or "category.number", for example Category1 "B" with Number
    ''' "03" gives "B.03". Only for a new row (Id_temp_conti zero) does it reject a code already
    ''' present in the temporary table. An existing row just gets its name text selected.
    ''' </summary>
    Private Sub Nomeconto_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Nomeconto.Enter
        ' Focus moves to Number, but the rest of the handler still runs.
        If IsNt(Number.Text) Then Number.Focus()

        BudgetItem = Category1.Text
        If Len(Number.Text) > 0 Then
            BudgetItem = BudgetItem & "." & Number.Text
        Else
            BudgetItem = Category1.Text
        End If
        If Not IsNt(BudgetItem) And IsNt(Id_temp_conti) Then

            TblInput = "Select contoreport from tempConti" & NomePc & " where contoreport = '" & Replace(BudgetItem, "'", "''") & "'"
            rrcd20.Open(TblInput, cn, 2, 2)
            If (Not rrcd20.EOF) Then
                ' On a duplicate, NumeroConto is cleared and focus returns to Number, so the code
                ' has to be rebuilt before Salvataggio will accept it.
                MsgBox(S_KeyDoubled)
                NumeroConto = ""
                BudgetItem = Category1.Text
                Number.Focus()
            End If
            rrcd20.Close()

        Else
            With Nomeconto
                .Select(0, Len(.Text))
            End With
        End If


    End Sub

    Private Sub Nomeconto_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Nomeconto.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        ' Enter (13) is swallowed so it does not reach the textbox. For projects above 10000001, a
        ' name containing "non rend" is refused and the whole form is cleared. An empty name keeps
        ' the focus here.
        If KeyAscii = 13 Then
            eventArgs.Handled = True
            If IsNt(Nomeconto.Text) = False Then
                If Nomeconto.Text Like "oneri non rend*" And Id_Progetto > 10000001 Then
                    MsgBox(S_WrongAccount)
                    Azzera()
                End If
                If Nomeconto.Text Like "*non rend*" And Id_Progetto > 10000001 Then
                    MsgBox(S_WrongAccount)
                    Azzera()
                End If
                UnMisura.Focus()
            Else
                Nomeconto.Focus()
            End If

        End If
    End Sub

    ''' <summary>
    ''' Only when Number is empty does it propose one above the highest number of the category in
    ''' the temporary table. Sorting descending makes the first row the maximum.
    ''' </summary>
    Private Sub Number_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Number.Enter
        If IsNt(Category1.Text) Then DCTipoConto.Focus()
        If IsNt(Number.Text) Then

            TblInput = "select * from tempConti" & NomePc & " where category = '" & Replace(Category1.Text, "'", "''") & "' ORDER BY number desc"
            rrcd0.Open(TblInput, cn, 1, 2)
            ' This starting value makes an empty category give "0", and a top row with an empty
            ' number give 1.
            Number.Text = 0
            If rrcd0.EOF Then

            ElseIf rrcd0.Fields("category").Value = Category1.Text Then
                If Not IsNt(rrcd0.Fields("number").Value) Then
                    Number.Text = CDbl(rrcd0.Fields("number").Value)
                End If
                ' With Option Strict Off, the text is converted to a number before adding. For
                ' example, "5" becomes 6.
                Number.Text = Number.Text + 1
            End If
            rrcd0.Close()
            With Number
                .Select(0, Len(.Text))
            End With
        End If
        With Number
            .Select(0, Len(.Text))
        End With
    End Sub

    ''' <summary>
    ''' On Enter it finds a level if none is set, then builds the account code into NumeroConto and
    ''' Contoreport before moving to the name.
    ''' </summary>
    Private Sub Number_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Number.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then
            eventArgs.Handled = True
            If IsNt(C_livello) = True Then
                TrovaLivello()
            End If


            If (Id_Progetto = 10000001) Then
                Stringa = ""
                Dim I As Integer
                ' For project 10000001 only, the number is formatted with a pattern built by
                ' FormatIntZero from the length returned by SConto_lungo.
                I = SConto_lungo()
                Stringa = FormatIntZero(Number.Text, I, "0")
                Number.Text = Format(Number.Text, Stringa)
                Contoreport.Text = Category1.Text & "." & Number.Text
                NumeroConto = Contoreport.Text
            Else
                NumeroConto = Category1.Text
                If Len(Number.Text) > 0 Then
                    If IsNumeric(Number.Text) Then
                        ' A single nonzero digit gets a leading zero, so "5" becomes "05" and the
                        ' code "B.05". "0" stays as it is, giving "B.0", which is the code form
                        ' exempt from the group check.
                        If Len(Number.Text) = 1 And Strings.Right(Number.Text, 1) > 0 And Id_Progetto > 10000001 Then
                            Number.Text = "0" & Number.Text
                        End If
                        NumeroConto = NumeroConto & "." & Number.Text
                    End If
                Else
                    ' An empty number becomes "00", so the code is always "category.number".
                    Number.Text = "00"
                    NumeroConto = NumeroConto & "." & Number.Text
                End If
                Contoreport.Text = Category1.Text
                If Len(Number.Text) > 0 Then
                    Contoreport.Text = Contoreport.Text & "." & Number.Text
                Else
                    Contoreport.Text = Category1.Text
                End If
            End If
            Nomeconto.Enabled = True
            Nomeconto.Focus()
        End If
    End Sub

    Private Sub AggPartitaDoppia(ByRef idcontoOld As Integer, ByRef IdContoNew As Integer)
        sql = "select * from partitadoppia as A"
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & " A.idconto=" & idcontoOld
        sql = sql & vbCrLf & " and not exists"
        sql = sql & vbCrLf & " ("
        sql = sql & vbCrLf & " Select idconto from  bustetesta as B "
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & " A.numerotransazione = B.numerotransazione "
        sql = sql & vbCrLf & " and "
        sql = sql & vbCrLf & " A.idsede = B.idsedelocale "
        sql = sql & vbCrLf & " )"
    End Sub

    ''' <summary>
    ''' Clears every input and zeroes all the ids, including Id_temp_conti and C_gruppocoge_old,
    ''' returning the form to a blank new-row state.
    ''' </summary>
    Private Sub Azzera()

        DCTipoConto.Text = ""
        DCConti.Text = ""


        Category1.Text = ""

        Number.Text = ""
        NumeroConto = ""
        BudgetItem = ""

        UnMisura.Text = ""
        Quant.Text = ""
        Price.Text = ""

        Contoreport.Text = ""
        Nomeconto.Text = ""
        C_gruppocoge = 0
        C_livello = 0
        C_Conto = 0
        Id_temp_conti = 0
        C_gruppocoge_old = 0
    End Sub
    Private Sub AzzeraTitoli()
        On Error Resume Next
        C_Riga = 0
        Dt1.Text = ""
        T1.Text = ""
        T2.Text = ""
        T3.Text = ""
        T4.Text = ""
        T5.Text = ""
        Dt1.Text = ""
        Dt2.Text = ""
        Dt3.Text = ""
        Dt4.Text = ""
        Dt5.Text = ""
        Category.Text = ""
        Titolo.Text = ""
    End Sub
    ''' <summary>
    ''' Each failed check sets Errore to True and leaves at the first problem. Afterwards it either
    ''' edits the row given by Id_temp_conti or adds a row with IdConto 0, writes the fields, and
    ''' then resets to new-row mode.
    ''' </summary>
    Private Sub Salvataggio()


        ' A chart-of-accounts group is required unless the account code ends in ".0". This matches
        ' AggiornaConti, which also ignores codes ending ".0" when looking for unassigned
        ' accounts.
        If IsNt(C_gruppocoge) And Strings.Right(Category1.Text & "." & Number.Text, 2) <> ".0" Then MsgBox(S_MancaPdC, MsgBoxStyle.Critical) : Errore = True : Exit Sub
        If IsNt(C_Sede) Then MsgBox(S_MancaSede, MsgBoxStyle.Critical) : Errore = True : Exit Sub
        If IsNt(NumeroConto) Then MsgBox(S_NonCompleto, MsgBoxStyle.Critical) : Errore = True : Exit Sub
        If IsNt(Nomeconto.Text) Then MsgBox(S_NonCompleto, MsgBoxStyle.Critical) : Errore = True : Exit Sub
        If IsNt(Contoreport.Text) Then MsgBox(S_NonCompleto, MsgBoxStyle.Critical) : Errore = True : Exit Sub
        If IsNt(Id_Progetto) Then MsgBox(S_MancaProgetto, MsgBoxStyle.Critical) : Errore = True : Exit Sub
        If IsNt(Category1.Text) Then MsgBox(S_NonCompleto, MsgBoxStyle.Critical) : Errore = True : Exit Sub
        If IsNt(Number.Text) Then MsgBox(S_NonCompleto, MsgBoxStyle.Critical) : Errore = True : Exit Sub
        If IsNt(Nomeconto.Text) Then MsgBox(S_NonCompleto, MsgBoxStyle.Critical) : Errore = True : Exit Sub

        ' The code is rebuilt from the current Category1 and Number text, so the stored value
        ' matches them even if Enter in Number was never pressed.
        Contoreport.Text = Category1.Text
        If Not IsNt(Number.Text) Then
            Contoreport.Text = Contoreport.Text & "." & Number.Text
        Else
            Errore = True
            'Errore nella Registrazione di un nuovo conto.
            Number.Focus()
            Exit Sub
        End If

        On Error Resume Next
        Me.Cursor = Cursors.AppStarting

        If Not IsNt(Id_temp_conti) Then
            TblInput = "Select * from tempConti" & NomePc & " where idautonumber=" & Id_temp_conti
            rrcd1.Open(TblInput, cn, 1, 2)
        Else
            TblInput = "Select * from tempConti" & NomePc & " "
            rrcd1.Open(TblInput, cn, 1, 2)
            rrcd1.AddNew()
            rrcd1.Fields("IdConto").Value = 0
        End If
        rrcd1.Fields("idsede").Value = C_Sede
        rrcd1.Fields("contoreport").Value = Contoreport.Text
        ' The same code is written to contoreport, numeroconto and idchiave.
        rrcd1.Fields("numeroconto").Value = Contoreport.Text
        rrcd1.Fields("nomeconto").Value = Nomeconto.Text
        rrcd1.Fields("IdTitolo").Value = C_livello
        rrcd1.Fields("idprogetto").Value = Id_Progetto
        rrcd1.Fields("IdGruppoCoge").Value = C_gruppocoge

        rrcd1.Fields("idchiave").Value = Contoreport.Text
        rrcd1.Fields("category").Value = Category1.Text
        rrcd1.Fields("number").Value = Number.Text
        rrcd1.Fields("descrizione").Value = Nomeconto.Text

        'Aggiorno Gruppo Coge precedente al file originale solo se si differente dal nuovo
        If Not IsNt(C_gruppocoge_old) And C_gruppocoge_old <> C_gruppocoge Then
            rrcd1.Fields("idgruppocogeold").Value = C_gruppocoge_old
        End If

        On Error Resume Next

        ' Errors now go to Errore_, which shows the message and resumes at the next statement.
        ' This means a failed Update still reaches Close and the bulk update below.
        On Error GoTo Errore_

        rrcd1.Fields("UnMisura").Value = UnMisura.Text
        ' An empty quantity or price is not written, so the field keeps whatever the recordset
        ' already holds for it.
        If Not IsNt(Quant.Text) Then
            rrcd1.Fields("Quant").Value = Quant.Text
        Else

        End If
        If Not IsNt(Price.Text) Then
            rrcd1.Fields("Price").Value = Price.Text
        Else

        End If
        rrcd1.Update()
        rrcd1.Close()
        On Error GoTo Errore_
        ' Rows of the same category that have no title level yet receive C_livello. For example,
        ' if category "B" has rows with IdTitolo 0 and C_livello is 4, those rows become 4.
        sql = "Update tempConti" & NomePc & " set "
        sql = sql & " IdTitolo = " & C_livello
        sql = sql & " where "
        sql = sql & " category ='" & Replace(Category1.Text, "'", "''") & "'"
        sql = sql & " and (IdTitolo =0 or IdTitolo is null)"
        EseguiSqlComm(sql)
        On Error Resume Next
        ' Zeroing Id_temp_conti makes the next save add a new row instead of overwriting this one.
        Id_temp_conti = 0
        Ridimensiona()
        Me.Cursor = Cursors.Default
        Exit Sub
Errore_:
        MsgBox(Err.Description)
        Resume Next
    End Sub

End Class
