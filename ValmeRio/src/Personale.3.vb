' Copies the selected row of the DataGrid1 grid into the form's edit controls. Ids from the row
' are kept in shared C_ variables, and CaricaValore turns them into display text using the table
' and column names passed to it. When the row has no net amount, one is computed from the dates,
' the daily allowance and the salary. The twelve monthly boxes are filled last, and then TotAnnuo
' runs.
Imports System.Data.SqlClient
Imports System.Math
Imports System.String
Imports System.Windows.Forms.DataGridView
Partial Friend Class Personale
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' These controls are filled from the current grid row by Visualizza; the combo boxes receive
    ''' descriptive text, while the matching ids stay in the C_ variables.
    ''' </summary>
    Public WithEvents Mese7 As TextBox
    Public WithEvents Mese8 As TextBox
    Public WithEvents Mese9 As TextBox
    Public WithEvents Mese10 As TextBox
    Public WithEvents Mese11 As TextBox
    Public WithEvents Annullamento As CheckBox
    Public WithEvents DataFine As TextBox
    Public WithEvents DataStart As TextBox
    Public WithEvents Diaria As TextBox
    Public WithEvents salario As TextBox
    Public WithEvents ImportoNetto As TextBox
    Public WithEvents DataCombo1 As ComboBox
    Public WithEvents DataCombo3 As ComboBox
    Public WithEvents DataCombo2 As ComboBox
    Public WithEvents DCBItem As ComboBox
    Public WithEvents DCValute As ComboBox
    Public WithEvents ComboSede As ComboBox
    Public WithEvents DcProgetto As ComboBox
    Public WithEvents DataGrid1 As DataGridView

    Private Sub Visualizza()
        If IsNt(DataGrid1.Rows.Count) Then Exit Sub

        On Error Resume Next

        ' Scroll position and row index are stored in shared fields; PosDgv1 is reset to 0 first
        ' so that, if reading CurrentRow fails under Resume Next, it stays 0 rather than keeping
        ' an older index.
        PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
        PosDgv1 = 0
        PosDgv1 = CType(DataGrid1.CurrentRow.Index, Integer)

        ' From here on every read goes through CurrentRow, so any error (for example a missing
        ' column) skips only that statement and leaves the control showing its previous value.
        Id_Personale = (DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("Idpersona").Value)
        If Not IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idprogetto").Value) Then
            C_Progetto = (DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idprogetto").Value)


            DcProgetto.Text = CaricaValore("progetti", "titolobreve", "id", C_Progetto)
        End If
        ' CaricaConti runs after C_Progetto and DcProgetto have been set for this row; moving it
        ' earlier would run it against the previous row's project.
        CaricaConti()
        If Not IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("IdFunzione").Value) Then
            C_funzione = (DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("IdFunzione").Value)
            DataCombo1.Text = CaricaValore("funzione", "descrizionefunzione", "idfunzione", C_funzione)
        End If

        If Not IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("Diaria").Value) Then
            Diaria.Text = FormatNumber(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("Diaria").Value, 2)
        Else
            Diaria.Text = FormatNumber(0, 2)
        End If
        If Not IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("salario").Value) Then
            ' With IncludeLeadingDigit set to False, a value of 0.5 is shown as ",50" or ".50"
            ' with no leading zero; the fallback "0,00" is a fixed literal with a comma, whatever
            ' the culture.
            salario.Text = FormatNumber(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("salario").Value, 2, TriState.False)
        Else
            salario.Text = "0,00"
        End If

        On Error Resume Next
        If Not IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idsede").Value) Then
            C_Sede = (DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idsede").Value)
        Else
            ' A null sede still triggers the lookup, using key 0.
            C_Sede = 0
        End If
        ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_Sede)
        On Error Resume Next
        ' C_Conto takes the raw cell value before the check, so a null account clears the id but
        ' leaves DCBItem's old text in place.
        C_Conto = (DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idconto").Value)
        If Not IsNt(C_Conto) Then
            DCBItem.Text = CaricaValore("Conti", "Nomeconto", "idconto", C_Conto)
        End If

        C_Valuta = (DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("IdValuta").Value)

        If Not IsNt(C_Valuta) Then
            DCValute.Text = CaricaValore("valute", "descrizione", "id", C_Valuta)
        End If

        If Not IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("IdTipoContributo").Value) Then
            C_contratto = (DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("IdTipoContributo").Value)
            DataCombo2.Text = CaricaValore("tipocontributo", "tipocontributo", "idtipocontributo", C_contratto)
        End If

        If Not IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idContatto").Value) Then
            C_Contatto = (DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idContatto").Value)
            If Not IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idContatto").Value) Then
                C_tipo = F_IdTipoAnagrafica(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idContatto").Value)
            End If
            DataCombo3.Text = CaricaValore("contatti", "nomesocietà", "idcontatto", C_Contatto)
        End If


        ' Dates are written only when present; otherwise the old text remains and is what the
        ' net-amount fallback below parses.
        If Not IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("DataStart").Value) Then
            DataStart.Text = CStr(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("DataStart").Value)
        End If
        If Not IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("DataFine").Value) Then
            DataFine.Text = CStr(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("DataFine").Value)
        End If
        If Not IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("Anno").Value) Then
            Anno.Text = CStr(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("Anno").Value)
            Anno1.Text = CStr(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("Anno").Value)
        End If
        ' Any value that IsNt does not treat as empty checks the box.
        If IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("Annullamento").Value) Then
            Annullamento.CheckState = CheckState.Unchecked
        Else
            Annullamento.CheckState = CheckState.Checked
        End If
        Dim Tot As Decimal
        If Not IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("ImportoNetto").Value) Then
            ImportoNetto.Text = FormatNumber(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("ImportoNetto").Value, 2)
        Else
            ' Days are counted inclusively, and Abs makes the order of the two dates irrelevant.
            ' For example, the 1st to the 10th of a month gives DateDiff 9, plus 1, so 10 days.
            DayOfyear = Abs(DateDiff(DateInterval.Day, CType(DataStart.Text, Date), CType(DataFine.Text, Date))) + 1
            MonthOfYear = Abs(DateDiff(DateInterval.Month, CType(DataStart.Text, Date), CType(DataFine.Text, Date)))

            ' The previously formatted text is parsed back with CDbl under the current culture.
            ' Example: 10 days × Diaria 50 + salario 1000 = 1500,00.
            Tot = DayOfyear * (CDbl(Diaria.Text) + 0) + (CDbl(salario.Text) + 0)
            ImportoNetto.Text = FormatNumber(Tot, 2)
        End If

        ' Grid columns mese1–mese12 map to boxes Mese0–Mese11, offset by one. A null cell makes
        ' FormatNumber fail, which under Resume Next leaves only that box unchanged.
        Mese0.Text = FormatNumber(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("mese1").Value, 2)
        Mese1.Text = FormatNumber(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("mese2").Value, 2)
        Mese2.Text = FormatNumber(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("mese3").Value, 2)
        Mese3.Text = FormatNumber(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("mese4").Value, 2)
        Mese4.Text = FormatNumber(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("Mese5").Value, 2)
        Mese5.Text = FormatNumber(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("Mese6").Value, 2)
        Mese6.Text = FormatNumber(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("Mese7").Value, 2)
        Mese7.Text = FormatNumber(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("Mese8").Value, 2)
        Mese8.Text = FormatNumber(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("Mese9").Value, 2)
        Mese9.Text = FormatNumber(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("Mese10").Value, 2)
        Mese10.Text = FormatNumber(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("Mese11").Value, 2)
        Mese11.Text = FormatNumber(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("Mese12").Value, 2)


        ' TotAnnuo is called last, once all twelve monthly boxes hold this row's values.
        TotAnnuo()


    End Sub
End Class
