Imports System.Data.SqlClient

Partial Friend Class Movimenti_mastri_trasf
    Inherits System.Windows.Forms.Form

    ''' <summary>Received and paid in currency over the listed movements, cleared by Calcola_totali.</summary>
    Dim Ricevuto, Pagato As Double

    ''' <summary>Sums the currency columns of the listed movements (7 received, 8 paid) into Ricevuto and Pagato.</summary>
    Private Sub Select_saldo_Mastro()
        For Each r As DataGridViewRow In DataGrid1.Rows
            If Not IsNt(r.Cells(7).Value) Then Ricevuto += r.Cells(7).Value
            If Not IsNt(r.Cells(8).Value) Then Pagato += r.Cells(8).Value
        Next
    End Sub

    ''' <summary>After a project is chosen, DataCombo2 offers only the branches where it has movements.</summary>
    Private Sub CaricaSede()
        CaricaSedi(DataCombo2, "IdSedeCompetenza", "IdProgettoRendiconto", C_Progetto)
    End Sub

    ''' <summary>After a branch is chosen, DataSedeAmm offers only the administrative branches of its movements.</summary>
    Private Sub CaricaSedeAmm()
        CaricaSedi(DataSedeAmm, "IdSedeAmm", "IdSedeCompetenza", C_Sede)
    End Sub

    Private Sub CaricaSedi(Combo As ComboBox, Sede As String, Filtro As String, Valore As Double)
        Dim Sedi As New DataTable
        Apri_Cs()
        Using Comando As New SqlCommand("SELECT E.IdSede, E.Città FROM partitadoppia AS P INNER JOIN ElencoSedi AS E ON P." & Sede & " = E.IdSede WHERE P." & Filtro & " = @valore GROUP BY E.IdSede, E.Città ORDER BY E.Città", cs)
            Comando.Parameters.AddWithValue("@valore", Valore)
            Sedi.Load(Comando.ExecuteReader())
        End Using
        cs.Close()
        Combo.DataSource = Sedi
        Combo.DisplayMember = "Città"
        Combo.ValueMember = "IdSede"
        Combo.Text = ""
    End Sub

    ''' <summary>View: lists the transfers for the chosen project or branch and computes their balances.</summary>
    Private Sub Command5_Click(sender As Object, e As EventArgs) Handles Command5.Click
        Ridimensiona()
        Calcola_totali()
    End Sub

    ''' <summary>Records: the currency movements of the chosen project or branch, to Excel.</summary>
    Private Sub Command6_Click(sender As Object, e As EventArgs) Handles Command6.Click
        Esporta_MovValutaSede()
    End Sub

    ''' <summary>The listed transfers to Excel.</summary>
    Private Sub Command7_Click(sender As Object, e As EventArgs) Handles Command7.Click
        EsportaInExcel()
    End Sub

    ''' <summary>Choosing a kind of transfer lists those transfers (Ridimensiona clears the choice after the list).</summary>
    Private Sub RadioButton_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton1.CheckedChanged, RadioButton2.CheckedChanged, RadioButton3.CheckedChanged, RadioButton4.CheckedChanged, RadioButton5.CheckedChanged, RadioButton6.CheckedChanged, RadioButton7.CheckedChanged, RadioButton8.CheckedChanged
        If Not CType(sender, RadioButton).Checked Then Exit Sub
        Ridimensiona()
        Calcola_totali()
    End Sub
End Class
