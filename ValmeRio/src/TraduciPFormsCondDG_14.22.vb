' Sets the column header captions of DataGrid1 on the forms RibaEmissione, RibaEmissione1 and
' RibaModifica to match the client language. Each public routine passes its form's name as a
' string to TreatForms.IsLd and returns at once when that check is false, leaving the grid
' untouched. Id_LinguaClient then selects one of four explicit caption sets (EN, ES, PO, FR) or
' the Case Else set, which holds the Italian captions. Only the listed column indices are renamed;
' every other column keeps the header it already had.
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Windows.Forms

Partial Module TraduciPFormsCondDG_14


    ''' <summary>
    ''' Renames columns 4 through 12 of RibaEmissione.DataGrid1. Columns 0 to 3 and any column past
    ''' 12 are left as they are.
    ''' </summary>
    Public Sub TraduciFormDataGrid_RibaEmissione()

        ' With Resume Next, a failing assignment such as an index beyond the grid's column count
        ' is skipped silently. The remaining headers are still set, so a grid with fewer columns
        ' ends up partly translated and raises no error.
        On Error Resume Next

        Dim ok As String = "RibaEmissione"
        ' The string must match the name that IsLd checks. Renaming the form without updating this
        ' literal makes the routine return without doing anything.
        If Not TreatForms.IsLd(ok) Then Exit Sub

        ' Any code other than the four listed, including lower-case variants unless Option Compare
        ' Text is in effect, falls through to Case Else and receives the Italian captions.
        Select Case Id_LinguaClient
            Case "EN"
                ' Columns 10 to 12 are assigned before 4 to 9 in every branch. Because each
                ' assignment is independent, the order has no effect on the result.
                RibaEmissione.DataGrid1.Columns.Item(10).HeaderText = "IA %"
                RibaEmissione.DataGrid1.Columns.Item(11).HeaderText = "Limit IA"
                RibaEmissione.DataGrid1.Columns.Item(12).HeaderText = "IA Use"
                RibaEmissione.DataGrid1.Columns.Item(4).HeaderText = "Name"
                RibaEmissione.DataGrid1.Columns.Item(5).HeaderText = "Limit Cash"
                RibaEmissione.DataGrid1.Columns.Item(6).HeaderText = "Cash payment (-)"
                RibaEmissione.DataGrid1.Columns.Item(7).HeaderText = "Sbf %"
                RibaEmissione.DataGrid1.Columns.Item(8).HeaderText = "Limit SBF"
                RibaEmissione.DataGrid1.Columns.Item(9).HeaderText = "Sbf Use"
            Case "ES"
                RibaEmissione.DataGrid1.Columns.Item(10).HeaderText = "Af %"
                RibaEmissione.DataGrid1.Columns.Item(11).HeaderText = "Fido Af"
                RibaEmissione.DataGrid1.Columns.Item(12).HeaderText = "Af Utilizzo"
                RibaEmissione.DataGrid1.Columns.Item(4).HeaderText = "Nombre"
                RibaEmissione.DataGrid1.Columns.Item(5).HeaderText = "Fido Caso"
                RibaEmissione.DataGrid1.Columns.Item(6).HeaderText = "Dinero en efectivo (-)"
                RibaEmissione.DataGrid1.Columns.Item(7).HeaderText = "SBF%"
                RibaEmissione.DataGrid1.Columns.Item(8).HeaderText = "Fido SBF"
                RibaEmissione.DataGrid1.Columns.Item(9).HeaderText = "SBF Uso"
            Case "PO"
                RibaEmissione.DataGrid1.Columns.Item(10).HeaderText = "Af %"
                RibaEmissione.DataGrid1.Columns.Item(11).HeaderText = "Fido Af"
                RibaEmissione.DataGrid1.Columns.Item(12).HeaderText = "Af Utilizzo"
                RibaEmissione.DataGrid1.Columns.Item(4).HeaderText = "Nome"
                RibaEmissione.DataGrid1.Columns.Item(5).HeaderText = "Caso Fido"
                RibaEmissione.DataGrid1.Columns.Item(6).HeaderText = "Usando o dinheiro (-)"
                RibaEmissione.DataGrid1.Columns.Item(7).HeaderText = "SBF%"
                RibaEmissione.DataGrid1.Columns.Item(8).HeaderText = "Fido SBF"
                RibaEmissione.DataGrid1.Columns.Item(9).HeaderText = "Use SBF"
            Case "FR"
                RibaEmissione.DataGrid1.Columns.Item(10).HeaderText = "Af %"
                RibaEmissione.DataGrid1.Columns.Item(11).HeaderText = "Fido Af"
                RibaEmissione.DataGrid1.Columns.Item(12).HeaderText = "AF usage"
                RibaEmissione.DataGrid1.Columns.Item(4).HeaderText = "Nom"
                RibaEmissione.DataGrid1.Columns.Item(5).HeaderText = "Fido Case"
                RibaEmissione.DataGrid1.Columns.Item(6).HeaderText = "Utilisation de trésorerie (-)"
                RibaEmissione.DataGrid1.Columns.Item(7).HeaderText = "SBF%"
                RibaEmissione.DataGrid1.Columns.Item(8).HeaderText = "Fido SBF"
                RibaEmissione.DataGrid1.Columns.Item(9).HeaderText = "SBF utilisation"
            ' This is the default Italian set. It is also what an unrecognised language code
            ' produces.
            Case Else
                RibaEmissione.DataGrid1.Columns.Item(10).HeaderText = "Af %"
                RibaEmissione.DataGrid1.Columns.Item(11).HeaderText = "Fido Af"
                RibaEmissione.DataGrid1.Columns.Item(12).HeaderText = "Af Utilizzo"
                RibaEmissione.DataGrid1.Columns.Item(4).HeaderText = "Nome "
                RibaEmissione.DataGrid1.Columns.Item(5).HeaderText = "Fido Case"
                RibaEmissione.DataGrid1.Columns.Item(6).HeaderText = "Cassa Utilizzo(-)"
                RibaEmissione.DataGrid1.Columns.Item(7).HeaderText = "Sbf %"
                RibaEmissione.DataGrid1.Columns.Item(8).HeaderText = "Fido Sbf"
                RibaEmissione.DataGrid1.Columns.Item(9).HeaderText = "Sbf Utilizzo"
        End Select

    End Sub
    ''' <summary>
    ''' Renames columns 0 through 5 of RibaEmissione1.DataGrid1, following the same
    ''' guard-then-select pattern as the routine above.
    ''' </summary>
    Public Sub TraduciFormDataGrid_RibaEmissione1()

        On Error Resume Next

        Dim ok As String = "RibaEmissione1"
        ' Like the check above, this exits before any grid access when IsLd rejects
        ' "RibaEmissione1".
        If Not TreatForms.IsLd(ok) Then Exit Sub

        Select Case Id_LinguaClient
            Case "EN"
                RibaEmissione1.DataGrid1.Columns.Item(0).HeaderText = "Name"
                RibaEmissione1.DataGrid1.Columns.Item(1).HeaderText = "Inv. Nr."
                RibaEmissione1.DataGrid1.Columns.Item(2).HeaderText = "I. Date"
                RibaEmissione1.DataGrid1.Columns.Item(3).HeaderText = "Due Date"
                RibaEmissione1.DataGrid1.Columns.Item(4).HeaderText = "Amount"
                RibaEmissione1.DataGrid1.Columns.Item(5).HeaderText = "Issue"
            Case "ES"
                RibaEmissione1.DataGrid1.Columns.Item(0).HeaderText = "Nombre"
                RibaEmissione1.DataGrid1.Columns.Item(1).HeaderText = "N Factura"
                RibaEmissione1.DataGrid1.Columns.Item(2).HeaderText = "E. Fecha"
                RibaEmissione1.DataGrid1.Columns.Item(3).HeaderText = "Fecha límite"
                RibaEmissione1.DataGrid1.Columns.Item(4).HeaderText = "Importe"
                RibaEmissione1.DataGrid1.Columns.Item(5).HeaderText = "Edición"
            Case "PO"
                RibaEmissione1.DataGrid1.Columns.Item(0).HeaderText = "Nome"
                RibaEmissione1.DataGrid1.Columns.Item(1).HeaderText = "N Invoice"
                RibaEmissione1.DataGrid1.Columns.Item(2).HeaderText = "Data F."
                RibaEmissione1.DataGrid1.Columns.Item(3).HeaderText = "Expiração"
                RibaEmissione1.DataGrid1.Columns.Item(4).HeaderText = "Valor"
                RibaEmissione1.DataGrid1.Columns.Item(5).HeaderText = "Questão"
            Case "FR"
                RibaEmissione1.DataGrid1.Columns.Item(0).HeaderText = "Nom"
                RibaEmissione1.DataGrid1.Columns.Item(1).HeaderText = "N facture"
                RibaEmissione1.DataGrid1.Columns.Item(2).HeaderText = "F. Date"
                RibaEmissione1.DataGrid1.Columns.Item(3).HeaderText = "Date Limite"
                RibaEmissione1.DataGrid1.Columns.Item(4).HeaderText = "Montant"
                RibaEmissione1.DataGrid1.Columns.Item(5).HeaderText = "Question"
            ' Italian captions for any language code not matched above. For example,
            ' Id_LinguaClient = "DE" lands here and column 3 reads "Scadenza".
            Case Else
                RibaEmissione1.DataGrid1.Columns.Item(0).HeaderText = "Nome "
                RibaEmissione1.DataGrid1.Columns.Item(1).HeaderText = "N.Fatt."
                RibaEmissione1.DataGrid1.Columns.Item(2).HeaderText = "Data F."
                RibaEmissione1.DataGrid1.Columns.Item(3).HeaderText = "Scadenza"
                RibaEmissione1.DataGrid1.Columns.Item(4).HeaderText = "Importo"
                RibaEmissione1.DataGrid1.Columns.Item(5).HeaderText = "Emetti"
        End Select


    End Sub
    ''' <summary>
    ''' Renames only columns 2 and 3 of RibaModifica.DataGrid1, which hold the invoice number and
    ''' the invoice date.
    ''' </summary>
    Public Sub TraduciFormDataGrid_RibaModifica()

        ' A missing column 2 or 3 is skipped here instead of raising an error.
        On Error Resume Next

        Dim ok As String = "RibaModifica"
        If Not TreatForms.IsLd(ok) Then Exit Sub

        Select Case Id_LinguaClient
            Case "EN"
                ' The foreign-language headers use runs of ordinary spaces inside the caption
                ' text.
                RibaModifica.DataGrid1.Columns.Item(2).HeaderText = "Nr.   Invoice"
                RibaModifica.DataGrid1.Columns.Item(3).HeaderText = "Invoice   date"
            Case "ES"
                RibaModifica.DataGrid1.Columns.Item(2).HeaderText = "Nr.   Factura"
                RibaModifica.DataGrid1.Columns.Item(3).HeaderText = "Fechas   de factura"
            Case "PO"
                RibaModifica.DataGrid1.Columns.Item(2).HeaderText = "Nr.   Faturas"
                RibaModifica.DataGrid1.Columns.Item(3).HeaderText = "Datas   factura"
            Case "FR"
                RibaModifica.DataGrid1.Columns.Item(2).HeaderText = "Nr.   facture"
                RibaModifica.DataGrid1.Columns.Item(3).HeaderText = "Dates   facture"
            Case Else
                ' ChrW(&HA0) is the Unicode non-breaking space. Each Italian header therefore has
                ' the form "Nr. " followed by NBSP, two spaces, two NBSPs and "Fatt.", which is
                ' not the same character sequence as the plain-space headers in the other
                ' branches. Replacing these with ordinary spaces changes the header text.
                RibaModifica.DataGrid1.Columns.Item(2).HeaderText = "Nr. " & ChrW(&HA0) & "  " & ChrW(&HA0) & ChrW(&HA0) & "Fatt."
                ' Built the same way as the column 2 header, with only the leading word changed to
                ' "Data ".
                RibaModifica.DataGrid1.Columns.Item(3).HeaderText = "Data " & ChrW(&HA0) & "  " & ChrW(&HA0) & ChrW(&HA0) & "Fatt."
        End Select

    End Sub
End Module
