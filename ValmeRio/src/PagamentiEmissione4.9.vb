' Supports a supplier payment batch (distinta) on a Windows form. It lists the bank accounts that
' can be picked, reloads a saved batch's bank, flags and dates, and writes the dates and currency
' back when the third tab is entered. The methods share form-level state such as sql, Id_Distinta,
' P_Sepa and C_banca. Each batch query is limited to rows with Manuale = 2 and Presentata = 0, so
' rows already presented are never read or changed here.
Imports System.Data.OleDb
Imports Microsoft.VisualBasic
Imports ADODB
Imports System.Data.SqlClient
Imports System.Math
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.Rebar

Partial Friend Class PagamentiEmissione4
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Fills DCBItem with mastro-3 accounts whose IdGruppi starts with C.IV.1. It leaves out report
    ''' codes ending in .0 and groups flagged BExcl. The inner join keeps only accounts that have a
    ''' BancheSedi row, and C_banca, when set, is excluded.
    ''' </summary>
    Private Sub CaricaDcBitem()
        sql = "SELECT "
        sql = sql & vbCrLf & " C.idconto "
        sql = sql & vbCrLf & " ,C.NomeConto+ ' ' + C.contoreport as NomeConto"
        sql = sql & vbCrLf & " ,C.IdGruppi"
        sql = sql & vbCrLf & " ,BS.IdValuta"
        sql = sql & vbCrLf & " from "
        sql = sql & vbCrLf & " conti C"
        sql = sql & vbCrLf & " INNER JOIN GruppiCoge GC on C.idGruppocoge=Gc.IdGruppo "
        sql = sql & vbCrLf & " INNER JOIN BancheSedi BS on C.idConto=BS.idConto "
        sql = sql & vbCrLf & " where C.idmastro = 3 and C.idgruppi like 'C.IV.1.%' and not C.contoreport like '%.0' AND not GC.BExcl = 1"
        If IsNt(C_banca) = False Then

            sql = sql & vbCrLf & " and not C.IdConto = " & C_banca
        End If

        ' With P_Sepa set, only banks whose state has Sepa = 1 remain in the list.
        If P_Sepa = True Then
            sql = sql & vbCrLf & " and EXISTS ( SELECT IdStato From Stati Where IdStato = BS.IdStato and Sepa=1)"
        End If

        sql = sql & vbCrLf & " order by C.IdGruppi,BS.IdValuta, NomeConto"

        SalvaInTxtComando(sql)
        CaricaCB2(DCBItem, sql, "NomeConto", "Idconto")

        ' If the lookup fails, the assignment is skipped and the combo keeps whatever text
        ' CaricaCB2 left.
        On Error Resume Next
        DCBItem.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_Conto)

    End Sub

    ''' <summary>
    ''' Starts a new batch: Id_Distinta is reset to 0 before the form is cleared and resized.
    ''' </summary>
    Private Sub Command3_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Command3.Click
        Id_Distinta = 0
        TabControl2.SelectedTab = TabPage2
        Azzera()
        Ridimensiona()
        RidimensioBanche()
    End Sub
    ''' <summary>
    ''' Both date boxes must be filled; otherwise the handler returns before any database update.
    ''' </summary>
    Private Sub TabPage3_Enter(ByVal sender As Object, ByVal e As EventArgs) Handles TabPage3.Enter

        If IsNt(TextBox3.Text) Then
            MsgBox(S_WrongData)
            TextBox3.Focus()
            Exit Sub
        End If
        If IsNt(TextBox1.Text) Then
            MsgBox(S_WrongData() & vbCrLf & "Inserisci la Data Valuta")
            TextBox1.Focus()
            Exit Sub
        End If

        'Update PagamentiDistintaDefinitiva
        If IsNt(TextBox3.Text) = False Then
            ' The presentation date goes to both FornitoriEmettiPagamenti and
            ' PagamentiDistintaDefinitiva, but the value date below is written only to
            ' PagamentiDistintaDefinitiva.
            sql = "Update FornitoriEmettiPagamenti SET DataPresentazione=" & StringaData(TextBox1.Text)
            sql = sql & vbCrLf & " Where numerodistinta = " & Id_Distinta
            sql = sql & vbCrLf & " AND Presentata =0"
            sql = sql & vbCrLf & " AND Manuale = 2"

            cn.Execute(sql)

            sql = "Update PagamentiDistintaDefinitiva  SET DataPresentazione=" & StringaData(TextBox1.Text)
            sql = sql & vbCrLf & " Where numerodistinta = " & Id_Distinta
            sql = sql & vbCrLf & " AND Presentata =0"
            sql = sql & vbCrLf & " AND Manuale = 2"

            cn.Execute(sql)
        End If

        If IsNt(TextBox3.Text) = False Then
            sql = "Update PagamentiDistintaDefinitiva  SET DataValuta=" & StringaData(TextBox3.Text)
            sql = sql & vbCrLf & " Where numerodistinta = " & Id_Distinta
            sql = sql & vbCrLf & " AND Presentata =0"
            sql = sql & vbCrLf & " AND Manuale = 2"

            cn.Execute(sql)
        End If


        ' The correlated subquery copies each payment's currency from the BancheSedi row of its
        ' bank; a bank without such a row gets a NULL IdValuta.
        sql = "UPDATE   FornitoriEmettiPagamenti set  IdValuta = (Select IdValuta From Banchesedi where IdConto = FornitoriEmettiPagamenti.idBanca)"
        sql = sql & vbCrLf & " Where   numerodistinta = " & Id_Distinta
        sql = sql & vbCrLf & " AND Presentata =0"
        sql = sql & vbCrLf & " AND Manuale = 2"
        cn.Execute(sql)


        ' Values are reloaded and totals recalculated only after all the updates, so the display
        ' shows what was just written.
        CaricaValoriDistinta()


        CalcolaTotale()

        RidimensionaEmissione()

    End Sub

    Private Sub VisualizzaDistinta()

        Dim rs As Recordset

        ' An empty Id_Distinta leaves the form untouched.
        If IsNt(Id_Distinta) Then
        Else
            On Error GoTo errore

            rs = rrcd0
            sql = "SELECT * FROM FornitoriEmettiPagamenti"
            sql = sql & vbCrLf & " Where numerodistinta = " & Id_Distinta
            sql = sql & vbCrLf & " AND  Manuale=2 "
            sql = sql & vbCrLf & " AND  Presentata=0  "


            rs.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

            ' Only the first matching row is read; its bank and flags stand for the whole batch.
            If Not rs.EOF Then
                C_ContoBanca = rs.Fields("IDBanca").Value
                C_BancaFiltra = rs.Fields("IDBanca").Value

                P_Sepa = rs.Fields("Sepa").Value
                P_euro = rs.Fields("PagInEuro").Value
                P_Estero = rs.Fields("Estero").Value


                TextBox1.Text = CDate(rs.Fields("DataPresentazione").Value)
                If IsDBNull(rs.Fields("DataValuta").Value) Then
                Else
                    TextBox3.Text = CDate(rs.Fields("DataValuta").Value)
                End If

            End If

            rs.Close()

            rs = Nothing

            ' The boxes are only ever set to Checked, so a box already checked stays checked when
            ' its flag is false.
            If P_Sepa Then
                CheckSepa1.CheckState = CheckState.Checked
            End If
            If P_euro Then
                CheckBox2.CheckState = CheckState.Checked
            End If
            If P_Estero Then
                CheckBox1.CheckState = CheckState.Checked
            End If
            Combo1.Text = CaricaValore("Conti", "ContoReport+' '+ NomeConto", "idconto", C_ContoBanca)

            If IsNt(TextBox1.Text) Then
                TextBox1.Text = Today
            End If


            If IsNt(TextBox3.Text) Then
                ' The value date defaults to five days after the presentation date; DateSerial
                ' rolls the day over, so 28 March gives 2 April.
                TextBox3.Text = DateSerial(Year(TextBox1.Text), Month(TextBox1.Text), Day(TextBox1.Text) + 5)

            End If

        End If
        Exit Sub
' Shows the error, saves the failing query text, then resumes at the next statement, so the rest
' of the loading still runs.
errore:
        MsgBox(Err.Description)
        SalvaInTxtComando(sql)
        Resume Next
    End Sub

End Class
