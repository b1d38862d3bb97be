' Translates the column header text of data grids on four screens (ElaboraForfait,
' ElaboraQuotaOng, Elenco_ContiBadge, FattureAnticipo) into the language held in
' ModuleTraduzioni.Id_LinguaClient. Each public Sub follows the same pattern. It passes the
' screen's name string to TreatForms.IsLd and returns at once when that gives False. Otherwise it
' picks a branch by language code and writes HeaderText by column index. The codes EN, ES, PO and
' FR have their own branches, and every other value takes Case Else, whose texts are Italian. The
' subs keep no state of their own and each touches only its own screen, so they can be called in
' any order; headers follow a new Id_LinguaClient only after the relevant sub is called again.
Partial Module TraduciPFormsCondDG_14
    ''' <summary>
    ''' Sets the headers of two grids on ElaboraForfait for the client language. Only the
    ''' headers listed here change. DataGrid1 columns 0 to 3 and DataGrid2 columns 0 and 3 keep
    ''' whatever text they already had.
    ''' </summary>
    Public Sub TraduciFormDataGrid_elaboraForfaitProgetto()
        ' On Error Resume Next makes every failing assignment silent. If, say, DataGrid1 had only
        ' 8 columns, Columns(8) and Columns(9) would raise an index error that is skipped, and the
        ' DataGrid2 lines would still run. A wrong index therefore shows up only as a header left
        ' with its previous text, never as an exception reaching the caller.
        On Error Resume Next
        Dim nf As String = "ElaboraForfait"
        ' The decision rests only on what TreatForms.IsLd returns for this name string. When it
        ' returns False, nothing is written and both grids keep their current headers.
        If TreatForms.IsLd(nf) = False Then
            Exit Sub
        End If
        ' Each code must match a Case exactly to get its own texts; any other value, for example
        ' "DE", takes Case Else. Here all five branches write the same columns (DataGrid1 4 to 9,
        ' DataGrid2 1, 2 and 4 to 9), so a language change replaces every header this sub handles.
        Select Case ModuleTraduzioni.Id_LinguaClient
            Case "EN"
                ' Indexes are positions in the grid's Columns collection. Inserting or reordering
                ' a column in the grid shifts which header receives which text. The same indexes
                ' repeat in every branch below and must be kept in step across all five.
                ElaboraForfait.DataGrid1.Columns(4).HeaderText = "Charges   shared"
                ElaboraForfait.DataGrid1.Columns(5).HeaderText = "Charges   Entered"
                ElaboraForfait.DataGrid1.Columns(6).HeaderText = "Charges  lump sum  entered"
                ElaboraForfait.DataGrid1.Columns(6).HeaderText = "Charges  lump sum  entered"
                ElaboraForfait.DataGrid1.Columns(7).HeaderText = "Total   Package"
                ElaboraForfait.DataGrid1.Columns(8).HeaderText = "Debit   Note  to Print"
                ElaboraForfait.DataGrid1.Columns(8).HeaderText = "Debit   Note  to Print"
                ElaboraForfait.DataGrid1.Columns(9).HeaderText = "New   Debit Note"

                ElaboraForfait.DataGrid2.Columns(1).HeaderText = "Project"
                ElaboraForfait.DataGrid2.Columns(2).HeaderText = "DN Nr."
                ElaboraForfait.DataGrid2.Columns(4).HeaderText = "Budget Ltem"
                ElaboraForfait.DataGrid2.Columns(5).HeaderText = "Date Note"
                ElaboraForfait.DataGrid2.Columns(6).HeaderText = "Lumpsum  package"
                ElaboraForfait.DataGrid2.Columns(7).HeaderText = "Taxable    Lump sum"
                ElaboraForfait.DataGrid2.Columns(8).HeaderText = "Amount"
                ElaboraForfait.DataGrid2.Columns(9).HeaderText = "Description"

            Case "ES"
                ElaboraForfait.DataGrid1.Columns(4).HeaderText = "Cargos   Reponerse"
                ElaboraForfait.DataGrid1.Columns(5).HeaderText = "Cargos   reg."
                ElaboraForfait.DataGrid1.Columns(6).HeaderText = "Cargos forfait  Reg."
                ElaboraForfait.DataGrid1.Columns(6).HeaderText = "Cargos forfait  Reg."
                ElaboraForfait.DataGrid1.Columns(7).HeaderText = "Total   dpaquete"
                ElaboraForfait.DataGrid1.Columns(8).HeaderText = "Nota   imprimir"
                ElaboraForfait.DataGrid1.Columns(9).HeaderText = "Nueva   Nota débito"

                ElaboraForfait.DataGrid2.Columns(1).HeaderText = "Proyecto"
                ElaboraForfait.DataGrid2.Columns(2).HeaderText = "N Nota"
                ElaboraForfait.DataGrid2.Columns(4).HeaderText = "Rubro"
                ElaboraForfait.DataGrid2.Columns(5).HeaderText = "Fecha Nota"
                ElaboraForfait.DataGrid2.Columns(6).HeaderText = "Paquete   lumpsum"
                ElaboraForfait.DataGrid2.Columns(7).HeaderText = "Suma global   imponible"
                ElaboraForfait.DataGrid2.Columns(8).HeaderText = "Importe"
                ElaboraForfait.DataGrid2.Columns(9).HeaderText = "Descripción"
            Case "PO"
                ElaboraForfait.DataGrid1.Columns(4).HeaderText = "Despesas   Recuperate"
                ElaboraForfait.DataGrid1.Columns(5).HeaderText = "Despesas   Reg"
                ElaboraForfait.DataGrid1.Columns(6).HeaderText = "Despesas forfait  Reg."
                ElaboraForfait.DataGrid1.Columns(6).HeaderText = "Despesas forfait  Reg."

                ElaboraForfait.DataGrid1.Columns(7).HeaderText = "Pacote   Total"
                ElaboraForfait.DataGrid1.Columns(8).HeaderText = "Debit Nota  para Imprimir"
                ElaboraForfait.DataGrid1.Columns(8).HeaderText = "Debit Nota  para Imprimir"
                ElaboraForfait.DataGrid1.Columns(9).HeaderText = "Novo   Nota de Débito"

                ElaboraForfait.DataGrid2.Columns(1).HeaderText = "Projeto"
                ElaboraForfait.DataGrid2.Columns(2).HeaderText = "N Nota"
                ElaboraForfait.DataGrid2.Columns(4).HeaderText = "Rubrica orçamental"
                ElaboraForfait.DataGrid2.Columns(5).HeaderText = "Data Nota"
                ElaboraForfait.DataGrid2.Columns(6).HeaderText = "Pacote   Lumpsum"
                ElaboraForfait.DataGrid2.Columns(7).HeaderText = "Montante fixo   tributável"
                ElaboraForfait.DataGrid2.Columns(8).HeaderText = "Valor"
                ElaboraForfait.DataGrid2.Columns(9).HeaderText = "Descrição"
            Case "FR"
                ElaboraForfait.DataGrid1.Columns(4).HeaderText = "Charges   récupérer"
                ElaboraForfait.DataGrid1.Columns(5).HeaderText = "Charges   registré"
                ElaboraForfait.DataGrid1.Columns(6).HeaderText = "Charges forfait  Registré"
                ElaboraForfait.DataGrid1.Columns(6).HeaderText = "Charges forfait  Registré"
                ElaboraForfait.DataGrid1.Columns(7).HeaderText = "Total   l'offre"
                ElaboraForfait.DataGrid1.Columns(8).HeaderText = "Debit   à Imprimer"
                ElaboraForfait.DataGrid1.Columns(9).HeaderText = "Nouveau   note de débit"

                ElaboraForfait.DataGrid2.Columns(1).HeaderText = "Projet"
                ElaboraForfait.DataGrid2.Columns(2).HeaderText = "N Nota"
                ElaboraForfait.DataGrid2.Columns(4).HeaderText = "Poste budgétaire"
                ElaboraForfait.DataGrid2.Columns(5).HeaderText = "Date Note"
                ElaboraForfait.DataGrid2.Columns(6).HeaderText = "Forfait   Lumpsum"
                ElaboraForfait.DataGrid2.Columns(7).HeaderText = "Imposable   forfaitaire"
                ElaboraForfait.DataGrid2.Columns(8).HeaderText = "Montant"
                ElaboraForfait.DataGrid2.Columns(9).HeaderText = "Description"
            ' Case Else also serves any code not listed above, so the Italian texts are the
            ' fallback for an unset or unknown language.
            Case Else
                ElaboraForfait.DataGrid1.Columns(4).HeaderText = "Spese    Recuperate"
                ElaboraForfait.DataGrid1.Columns(5).HeaderText = "Spese   Registrate"
                ElaboraForfait.DataGrid1.Columns(6).HeaderText = "Spese Forfait  Registrate"
                ElaboraForfait.DataGrid1.Columns(6).HeaderText = "Spese Forfait  Registrate"
                ElaboraForfait.DataGrid1.Columns(7).HeaderText = "Totale   Forfait"
                ElaboraForfait.DataGrid1.Columns(8).HeaderText = "Note   da Stampare"
                ElaboraForfait.DataGrid1.Columns(8).HeaderText = "Note   da Stampare"
                ElaboraForfait.DataGrid1.Columns(9).HeaderText = "Note   da Aggiungere"
                ElaboraForfait.DataGrid1.Columns(9).HeaderText = "Note   da Aggiungere"

                ElaboraForfait.DataGrid2.Columns(1).HeaderText = "Progetto"
                ElaboraForfait.DataGrid2.Columns(2).HeaderText = "N.Nota"
                ElaboraForfait.DataGrid2.Columns(4).HeaderText = "Budget Line"
                ElaboraForfait.DataGrid2.Columns(5).HeaderText = "Data Nota"
                ElaboraForfait.DataGrid2.Columns(6).HeaderText = "Quota    forfait"
                ElaboraForfait.DataGrid2.Columns(7).HeaderText = "Imponibile    forfait"
                ElaboraForfait.DataGrid2.Columns(8).HeaderText = "Importo"
                ElaboraForfait.DataGrid2.Columns(9).HeaderText = "Descrizione"

        End Select
    End Sub
    ''' <summary>
    ''' Renames headers of DataGrid1 on ElaboraQuotaOng, using the same guard, error handling and
    ''' language switch as the ElaboraForfait sub. EN and the default branch set columns 0, 2, 4 and
    ''' 5, while ES, PO and FR set only 0, 2 and 4. Column 5 therefore keeps whatever it held
    ''' before: after the default branch and then FR, it still reads "Quota    Terzi". Columns 1 and
    ''' 3 are written by no branch.
    ''' </summary>
    Public Sub TraduciFormDataGrid_ElaboraQuotaOng()
        On Error Resume Next
        Dim nf As String = "ElaboraQuotaOng"
        If TreatForms.IsLd(nf) = False Then
            Exit Sub
        End If
        Select Case ModuleTraduzioni.Id_LinguaClient
            Case "EN"
                ElaboraQuotaOng.DataGrid1.Columns(0).HeaderText = "Project"
                ElaboraQuotaOng.DataGrid1.Columns(2).HeaderText = "Charges Record"
                ElaboraQuotaOng.DataGrid1.Columns(4).HeaderText = "Own   Quote "
                ElaboraQuotaOng.DataGrid1.Columns(5).HeaderText = "Others   Quote "
            Case "ES"
                ElaboraQuotaOng.DataGrid1.Columns(0).HeaderText = "Proyecto"
                ElaboraQuotaOng.DataGrid1.Columns(2).HeaderText = "Cargos   Record"
                ElaboraQuotaOng.DataGrid1.Columns(4).HeaderText = "Acciones   propias"
            Case "PO"
                ElaboraQuotaOng.DataGrid1.Columns(0).HeaderText = "Projeto"
                ElaboraQuotaOng.DataGrid1.Columns(2).HeaderText = "Despesas   Registro"
                ElaboraQuotaOng.DataGrid1.Columns(4).HeaderText = "Acções   próprias"
            Case "FR"
                ElaboraQuotaOng.DataGrid1.Columns(0).HeaderText = "Projet"
                ElaboraQuotaOng.DataGrid1.Columns(2).HeaderText = "Charges  fiche"
                ElaboraQuotaOng.DataGrid1.Columns(4).HeaderText = "Actions  propres"
            Case Else
                ElaboraQuotaOng.DataGrid1.Columns(0).HeaderText = "Progetto"
                ElaboraQuotaOng.DataGrid1.Columns(2).HeaderText = "Spese    Registrate"
                ElaboraQuotaOng.DataGrid1.Columns(4).HeaderText = "Quota    Ong"
                ElaboraQuotaOng.DataGrid1.Columns(5).HeaderText = "Quota    Terzi"
        End Select
    End Sub
    ''' <summary>
    ''' Sets a single header, column 3 of DataGrid2 on Elenco_ContiBadge, after the same IsLd guard
    ''' used by the other subs. Every other column of this grid is left as it is. If DataGrid2 has
    ''' three or fewer columns, the assignment fails and On Error Resume Next skips it, leaving the
    ''' header unchanged.
    ''' </summary>
    Public Sub TraduciFormDataGrid_elenco_ContiBadge()
        On Error Resume Next
        Dim nf As String = "elenco_ContiBadge"
        If TreatForms.IsLd(nf) = False Then
            Exit Sub
        End If
        ' All five branches write column 3, so each language change fully replaces that one
        ' header.
        Select Case ModuleTraduzioni.Id_LinguaClient
            Case "EN"
                Elenco_ContiBadge.DataGrid2.Columns(3).HeaderText = "Wich Branches"
            Case "ES"
                Elenco_ContiBadge.DataGrid2.Columns(3).HeaderText = "Qué Lugares"
            Case "PO"
                Elenco_ContiBadge.DataGrid2.Columns(3).HeaderText = "Quais os espaços"
            Case "FR"
                Elenco_ContiBadge.DataGrid2.Columns(3).HeaderText = "Quels Endroits"
            Case Else
                Elenco_ContiBadge.DataGrid2.Columns(3).HeaderText = "Quali sedi"
        End Select
    End Sub
    ''' <summary>
    ''' Renames DataGrid1 headers on FattureAnticipo for columns 0 and 4 through 12, while columns 1
    ''' to 3 are never written here. The assignments in a branch do not depend on one another. Their
    ''' order (0, then 10 to 12, then 4 to 9) has no effect on the result, and one failing index
    ''' does not stop the rest under On Error Resume Next.
    ''' </summary>
    Public Sub TraduciFormDataGrid_FattureAnticipo()
        On Error Resume Next
        Dim nf As String = "FattureAnticipo"
        If TreatForms.IsLd(nf) = False Then
            Exit Sub
        End If
        ' Every branch writes the same ten columns. Switching between any two codes therefore
        ' replaces all of them and leaves no header from the previous language in this grid.
        Select Case ModuleTraduzioni.Id_LinguaClient
            Case "EN"
                FattureAnticipo.DataGrid1.Columns(0).HeaderText = "Issue"
                FattureAnticipo.DataGrid1.Columns(10).HeaderText = "IA %"
                FattureAnticipo.DataGrid1.Columns(11).HeaderText = "Limit IA"
                FattureAnticipo.DataGrid1.Columns(12).HeaderText = "IA Use"
                FattureAnticipo.DataGrid1.Columns(4).HeaderText = "Name"
                FattureAnticipo.DataGrid1.Columns(5).HeaderText = "Limit Cash"
                FattureAnticipo.DataGrid1.Columns(6).HeaderText = "Cash payment (-)"
                FattureAnticipo.DataGrid1.Columns(7).HeaderText = "Sbf %"
                FattureAnticipo.DataGrid1.Columns(8).HeaderText = "Limit SBF"
                FattureAnticipo.DataGrid1.Columns(9).HeaderText = "Sbf Use"
            Case "ES"
                FattureAnticipo.DataGrid1.Columns(0).HeaderText = "Emitir"
                FattureAnticipo.DataGrid1.Columns(10).HeaderText = "Af %"
                FattureAnticipo.DataGrid1.Columns(11).HeaderText = "Fido Af"
                FattureAnticipo.DataGrid1.Columns(12).HeaderText = "Af Utilizzo"
                FattureAnticipo.DataGrid1.Columns(4).HeaderText = "Nombre"
                FattureAnticipo.DataGrid1.Columns(5).HeaderText = "Fido Caso"
                FattureAnticipo.DataGrid1.Columns(6).HeaderText = "Dinero en efectivo (-)"
                FattureAnticipo.DataGrid1.Columns(7).HeaderText = "SBF%"
                FattureAnticipo.DataGrid1.Columns(8).HeaderText = "Fido SBF"
                FattureAnticipo.DataGrid1.Columns(9).HeaderText = "SBF Uso"

            Case "PO"
                FattureAnticipo.DataGrid1.Columns(0).HeaderText = "Edição"
                FattureAnticipo.DataGrid1.Columns(10).HeaderText = "Af %"
                FattureAnticipo.DataGrid1.Columns(11).HeaderText = "Fido Af"
                FattureAnticipo.DataGrid1.Columns(12).HeaderText = "Af Utilizzo"
                FattureAnticipo.DataGrid1.Columns(4).HeaderText = "Nome"
                FattureAnticipo.DataGrid1.Columns(5).HeaderText = "Caso Fido"
                FattureAnticipo.DataGrid1.Columns(6).HeaderText = "Usando o dinheiro (-)"
                FattureAnticipo.DataGrid1.Columns(7).HeaderText = "SBF%"
                FattureAnticipo.DataGrid1.Columns(8).HeaderText = "Fido SBF"
                FattureAnticipo.DataGrid1.Columns(9).HeaderText = "Use SBF"

            Case "FR"
                FattureAnticipo.DataGrid1.Columns(0).HeaderText = "Question"
                FattureAnticipo.DataGrid1.Columns(10).HeaderText = "Af %"
                FattureAnticipo.DataGrid1.Columns(11).HeaderText = "Fido Af"
                FattureAnticipo.DataGrid1.Columns(12).HeaderText = "AF usage"
                FattureAnticipo.DataGrid1.Columns(4).HeaderText = "Nom"
                FattureAnticipo.DataGrid1.Columns(5).HeaderText = "Fido Case"
                FattureAnticipo.DataGrid1.Columns(6).HeaderText = "Utilisation de trésorerie (-)"
                FattureAnticipo.DataGrid1.Columns(7).HeaderText = "SBF%"
                FattureAnticipo.DataGrid1.Columns(8).HeaderText = "Fido SBF"
                FattureAnticipo.DataGrid1.Columns(9).HeaderText = "SBF utilisation"

            ' The default branch writes "Nome " with a trailing space, which is stored in
            ' HeaderText exactly as written, like every other text here.
            Case Else
                FattureAnticipo.DataGrid1.Columns(0).HeaderText = "Emissione"
                FattureAnticipo.DataGrid1.Columns(10).HeaderText = "Af %"
                FattureAnticipo.DataGrid1.Columns(11).HeaderText = "Fido Af"
                FattureAnticipo.DataGrid1.Columns(12).HeaderText = "Af Utilizzo"
                FattureAnticipo.DataGrid1.Columns(4).HeaderText = "Nome "
                FattureAnticipo.DataGrid1.Columns(5).HeaderText = "Fido Case"
                FattureAnticipo.DataGrid1.Columns(6).HeaderText = "Cassa Utilizzo(-)"
                FattureAnticipo.DataGrid1.Columns(7).HeaderText = "Sbf %"
                FattureAnticipo.DataGrid1.Columns(8).HeaderText = "Fido Sbf"
                FattureAnticipo.DataGrid1.Columns(9).HeaderText = "Sbf Utilizzo"

        End Select
    End Sub
End Module
