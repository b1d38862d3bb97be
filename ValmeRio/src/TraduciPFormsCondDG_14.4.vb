' Sets the column header texts on the data grids of four accounting forms, one public Sub per
' form. Each Sub follows the same path: it puts its form's name in a string and asks
' TreatForms.IsLd about it, leaving at once when the answer is False. It then reads the shared
' Id_LinguaClient code and picks one Select Case branch, for EN, ES, PO or FR, with any other
' value falling to the Case Else labels. Only the HeaderText of the listed column indexes is
' written, so data, other columns and column order stay as they were. The Subs keep no state of
' their own and can be called in any order; running one again just writes the same texts.
Partial Module TraduciPFormsCondDG_14
    ''' <summary>
    ''' Relabels DataGrid1 on CespitiCorrezione. Indexes 3, 7, 8, 9 and 10 are positions in the
    ''' grid's Columns collection, so inserting or reordering columns on the form shifts which
    ''' header each text lands on.
    ''' </summary>
    Public Sub TraduciFormDataGrid_CespitiCorrezione()
        'MODULOCESPITICORREZIONE
        On Error Resume Next

        ' With On Error Resume Next in force, a failing assignment is skipped and the later ones
        ' still run. For example, Columns(10) on a grid of only 8 columns fails, so that header
        ' keeps its old text and no error reaches the caller.
        Dim strFormName As String = "CespitiCorrezione"
        ' When TreatForms.IsLd returns False for this name, the Sub exits before touching any
        ' grid, so the call changes nothing.
        If TreatForms.IsLd(strFormName) = False Then Exit Sub

        ' Id_LinguaClient is compared with each Case in turn, and the first equal value wins. Any
        ' value that equals none of EN, ES, PO or FR takes the Case Else branch.
        Select Case Id_LinguaClient
            Case "EN"

                ' Each statement addresses one column by index, so the order of the statements
                ' inside a branch does not change which header gets which text.
                CespitiCorrezione.DataGrid1.Columns(10).HeaderText = "Field"
                CespitiCorrezione.DataGrid1.Columns(3).HeaderText = "Branch"
                CespitiCorrezione.DataGrid1.Columns(7).HeaderText = "Share"
                CespitiCorrezione.DataGrid1.Columns(8).HeaderText = "Rate"
                CespitiCorrezione.DataGrid1.Columns(8).HeaderText = "Rate"
                CespitiCorrezione.DataGrid1.Columns(9).HeaderText = "Project"

            Case "ES"

                CespitiCorrezione.DataGrid1.Columns(10).HeaderText = "Oficina cargado"
                CespitiCorrezione.DataGrid1.Columns(3).HeaderText = "Rama"
                CespitiCorrezione.DataGrid1.Columns(7).HeaderText = "Cuota"
                CespitiCorrezione.DataGrid1.Columns(8).HeaderText = "Cuota"
                CespitiCorrezione.DataGrid1.Columns(8).HeaderText = "Cuota"
                CespitiCorrezione.DataGrid1.Columns(9).HeaderText = "Proyecto"

            Case "PO"

                CespitiCorrezione.DataGrid1.Columns(10).HeaderText = "Filial debitado"
                CespitiCorrezione.DataGrid1.Columns(3).HeaderText = "Filial"
                CespitiCorrezione.DataGrid1.Columns(7).HeaderText = "Ação"
                CespitiCorrezione.DataGrid1.Columns(8).HeaderText = "Ação"
                CespitiCorrezione.DataGrid1.Columns(8).HeaderText = "Ação"
                CespitiCorrezione.DataGrid1.Columns(9).HeaderText = "Projeto"

            Case "FR"

                CespitiCorrezione.DataGrid1.Columns(10).HeaderText = "Branche débité"
                CespitiCorrezione.DataGrid1.Columns(3).HeaderText = "Branche"
                CespitiCorrezione.DataGrid1.Columns(7).HeaderText = "Part"
                CespitiCorrezione.DataGrid1.Columns(8).HeaderText = "Part"
                CespitiCorrezione.DataGrid1.Columns(8).HeaderText = "Part"
                CespitiCorrezione.DataGrid1.Columns(9).HeaderText = "Projet"

            Case Else

                ' These are the fallback labels. Trace: with Id_LinguaClient = "DE", no Case
                ' matches, so column 3 shows "Sede", column 7 "Quota" and column 9 "Progetto".
                CespitiCorrezione.DataGrid1.Columns(10).HeaderText = "Sede addebitata"
                CespitiCorrezione.DataGrid1.Columns(3).HeaderText = "Sede"
                CespitiCorrezione.DataGrid1.Columns(7).HeaderText = "Quota"
                CespitiCorrezione.DataGrid1.Columns(8).HeaderText = "Quota €"
                CespitiCorrezione.DataGrid1.Columns(8).HeaderText = "Quota €"
                CespitiCorrezione.DataGrid1.Columns(9).HeaderText = "Progetto"

        End Select
    End Sub
    ''' <summary>
    ''' Same steps for ChiusuraDiffCambi.DataGrid1. The highest index written here is 20, so the
    ''' grid needs at least 21 columns for every header to be set. With fewer columns, the column 20
    ''' assignment fails silently and the other five still apply.
    ''' </summary>
    Public Sub TraduciFormDataGrid_ChiusuraDiffCambi()
        'MODULOCHIUSURADIFFCAMBI
        On Error Resume Next

        Dim strFormName As String = "ChiusuraDiffCambi"
        If TreatForms.IsLd(strFormName) = False Then Exit Sub

        Select Case Id_LinguaClient
            Case "EN"

                ChiusuraDiffCambi.DataGrid1.Columns(20).HeaderText = "Branch"
                ChiusuraDiffCambi.DataGrid1.Columns(4).HeaderText = "Close"
                ChiusuraDiffCambi.DataGrid1.Columns(6).HeaderText = "D Balance Cur"
                ChiusuraDiffCambi.DataGrid1.Columns(7).HeaderText = "C Balance Curr"
                ChiusuraDiffCambi.DataGrid1.Columns(8).HeaderText = "Balance D"
                ChiusuraDiffCambi.DataGrid1.Columns(9).HeaderText = "Balance C"

            Case "ES"

                ChiusuraDiffCambi.DataGrid1.Columns(20).HeaderText = "Rama"
                ChiusuraDiffCambi.DataGrid1.Columns(4).HeaderText = "Cerrar"
                ChiusuraDiffCambi.DataGrid1.Columns(6).HeaderText = "Equilibrar Val D"
                ChiusuraDiffCambi.DataGrid1.Columns(7).HeaderText = "Un equilibrio Val"
                ChiusuraDiffCambi.DataGrid1.Columns(8).HeaderText = "Equilibrio D"
                ChiusuraDiffCambi.DataGrid1.Columns(9).HeaderText = "Equilibrio C"

            Case "PO"

                ChiusuraDiffCambi.DataGrid1.Columns(20).HeaderText = "Filial"
                ChiusuraDiffCambi.DataGrid1.Columns(4).HeaderText = "Próximo"
                ChiusuraDiffCambi.DataGrid1.Columns(6).HeaderText = "Equilibrar Val D"
                ChiusuraDiffCambi.DataGrid1.Columns(7).HeaderText = "Um balanço Val"
                ChiusuraDiffCambi.DataGrid1.Columns(8).HeaderText = "Balanço D"
                ChiusuraDiffCambi.DataGrid1.Columns(9).HeaderText = "Equilíbrio C"

            ' Trace for "FR": column 20 becomes "Branche", column 4 "Fermer", column 8 "Solde D"
            ' and column 9 "Solde C". Columns 6 and 7 get their own texts.
            Case "FR"

                ChiusuraDiffCambi.DataGrid1.Columns(20).HeaderText = "Branche"
                ChiusuraDiffCambi.DataGrid1.Columns(4).HeaderText = "Fermer"
                ChiusuraDiffCambi.DataGrid1.Columns(6).HeaderText = "Équilibrer Val D"
                ChiusuraDiffCambi.DataGrid1.Columns(7).HeaderText = "Un équilibre Val"
                ChiusuraDiffCambi.DataGrid1.Columns(8).HeaderText = "Solde D"
                ChiusuraDiffCambi.DataGrid1.Columns(9).HeaderText = "Solde C"

            Case Else

                ' Columns 6 to 9 carry two D/A pairs, first the Val pair and then the € pair.
                ' Every branch writes these same four indexes, so a new language branch should
                ' write them too, or those headers keep whatever text they already had.
                ChiusuraDiffCambi.DataGrid1.Columns(20).HeaderText = "Sede"
                ChiusuraDiffCambi.DataGrid1.Columns(4).HeaderText = "Chiudi"
                ChiusuraDiffCambi.DataGrid1.Columns(6).HeaderText = "Saldo D Val"
                ChiusuraDiffCambi.DataGrid1.Columns(7).HeaderText = "Saldo A Val"
                ChiusuraDiffCambi.DataGrid1.Columns(8).HeaderText = "Saldo D €"
                ChiusuraDiffCambi.DataGrid1.Columns(9).HeaderText = "Saldo A €"

        End Select
    End Sub
    ''' <summary>
    ''' Relabels ChiusuraPatrimoniali.DataGrid1. For columns 4 and 6 to 9 it uses exactly the texts
    ''' ChiusuraDiffCambi gets. The two Subs differ only in their first assignment, which here puts
    ''' a project label on column 18 instead of a branch label on column 20. A change to the shared
    ''' balance labels therefore has to be made in both Subs.
    ''' </summary>
    Public Sub TraduciFormDataGrid_ChiusuraPatrimoniali()
        'MODULOCHIUSURAPATRIMONIALI
        On Error Resume Next

        Dim strFormName As String = "ChiusuraPatrimoniali"
        If TreatForms.IsLd(strFormName) = False Then Exit Sub

        Select Case Id_LinguaClient
            Case "EN"

                ChiusuraPatrimoniali.DataGrid1.Columns(18).HeaderText = "Project"
                ChiusuraPatrimoniali.DataGrid1.Columns(4).HeaderText = "Close"
                ChiusuraPatrimoniali.DataGrid1.Columns(6).HeaderText = "D Balance Cur"
                ChiusuraPatrimoniali.DataGrid1.Columns(7).HeaderText = "C Balance Curr"
                ChiusuraPatrimoniali.DataGrid1.Columns(8).HeaderText = "Balance D"
                ChiusuraPatrimoniali.DataGrid1.Columns(9).HeaderText = "Balance C"

            Case "ES"

                ChiusuraPatrimoniali.DataGrid1.Columns(18).HeaderText = "Proyecto"
                ChiusuraPatrimoniali.DataGrid1.Columns(4).HeaderText = "Cerrar"
                ChiusuraPatrimoniali.DataGrid1.Columns(6).HeaderText = "Equilibrar Val D"
                ChiusuraPatrimoniali.DataGrid1.Columns(7).HeaderText = "Un equilibrio Val"
                ChiusuraPatrimoniali.DataGrid1.Columns(8).HeaderText = "Equilibrio D"
                ChiusuraPatrimoniali.DataGrid1.Columns(9).HeaderText = "Equilibrio C"

            Case "PO"

                ' For "PO", column 18 reads "Projeto", matching the project label this Sub sets in
                ' every other branch.
                ChiusuraPatrimoniali.DataGrid1.Columns(18).HeaderText = "Projeto"
                ChiusuraPatrimoniali.DataGrid1.Columns(4).HeaderText = "Próximo"
                ChiusuraPatrimoniali.DataGrid1.Columns(6).HeaderText = "Equilibrar Val D"
                ChiusuraPatrimoniali.DataGrid1.Columns(7).HeaderText = "Um balanço Val"
                ChiusuraPatrimoniali.DataGrid1.Columns(8).HeaderText = "Balanço D"
                ChiusuraPatrimoniali.DataGrid1.Columns(9).HeaderText = "Equilíbrio C"

            Case "FR"

                ChiusuraPatrimoniali.DataGrid1.Columns(18).HeaderText = "Projet"
                ChiusuraPatrimoniali.DataGrid1.Columns(4).HeaderText = "Fermer"
                ChiusuraPatrimoniali.DataGrid1.Columns(6).HeaderText = "Équilibrer Val D"
                ChiusuraPatrimoniali.DataGrid1.Columns(7).HeaderText = "Un équilibre Val"
                ChiusuraPatrimoniali.DataGrid1.Columns(8).HeaderText = "Solde D"
                ChiusuraPatrimoniali.DataGrid1.Columns(9).HeaderText = "Solde C"

            Case Else

                ChiusuraPatrimoniali.DataGrid1.Columns(18).HeaderText = "Progetto"
                ChiusuraPatrimoniali.DataGrid1.Columns(4).HeaderText = "Chiudi"
                ChiusuraPatrimoniali.DataGrid1.Columns(6).HeaderText = "Saldo D Val"
                ChiusuraPatrimoniali.DataGrid1.Columns(7).HeaderText = "Saldo A Val"
                ChiusuraPatrimoniali.DataGrid1.Columns(8).HeaderText = "Saldo D €"
                ChiusuraPatrimoniali.DataGrid1.Columns(9).HeaderText = "Saldo A €"

        End Select
    End Sub
    ''' <summary>
    ''' Writes to the grid named DataGridCPO, not DataGrid1. Unlike the other three Subs, it sets no
    ''' project, branch or close header.
    ''' </summary>
    Public Sub TraduciFormDataGrid_ChiusuraPAtrimonialiaOng()
        'MODULOCHIUSURAPATRIMONIALI
        On Error Resume Next

        ' The string keeps the capital A of the form identifier used below. TreatForms.IsLd
        ' receives exactly this text, so keep it in step with the form's name if either one
        ' changes.
        Dim strFormName As String = "ChiusuraPAtrimonialiaOng"
        If TreatForms.IsLd(strFormName) = False Then Exit Sub

        Select Case Id_LinguaClient
            Case "EN"

                ' Columns 10 to 13 all get one identical label per language. The grid keeps them
                ' apart only by position, so their order on the form is what tells the user which
                ' is which.
                ChiusuraPAtrimonialiaOng.DataGridCPO.Columns(10).HeaderText = "OWN Balance"
                ChiusuraPAtrimonialiaOng.DataGridCPO.Columns(11).HeaderText = "OWN Balance"
                ChiusuraPAtrimonialiaOng.DataGridCPO.Columns(12).HeaderText = "OWN Balance"
                ChiusuraPAtrimonialiaOng.DataGridCPO.Columns(13).HeaderText = "OWN Balance"
                ' Columns 6 to 9 reuse the balance labels of the two closing grids above. Trace:
                ' with Id_LinguaClient = "ES", column 6 shows "Equilibrar Val D" on
                ' ChiusuraDiffCambi, ChiusuraPatrimoniali and this form alike.
                ChiusuraPAtrimonialiaOng.DataGridCPO.Columns(6).HeaderText = "D Balance Cur"
                ChiusuraPAtrimonialiaOng.DataGridCPO.Columns(7).HeaderText = "C Balance Curr"
                ChiusuraPAtrimonialiaOng.DataGridCPO.Columns(8).HeaderText = "Balance D"
                ChiusuraPAtrimonialiaOng.DataGridCPO.Columns(8).HeaderText = "Balance D"
                ChiusuraPAtrimonialiaOng.DataGridCPO.Columns(9).HeaderText = "Balance C"
                ChiusuraPAtrimonialiaOng.DataGridCPO.Columns(9).HeaderText = "Balance C"

            Case "ES"

                ChiusuraPAtrimonialiaOng.DataGridCPO.Columns(10).HeaderText = "Balance ONG"
                ChiusuraPAtrimonialiaOng.DataGridCPO.Columns(11).HeaderText = "Balance ONG"
                ChiusuraPAtrimonialiaOng.DataGridCPO.Columns(12).HeaderText = "Balance ONG"
                ChiusuraPAtrimonialiaOng.DataGridCPO.Columns(13).HeaderText = "Balance ONG"
                ChiusuraPAtrimonialiaOng.DataGridCPO.Columns(6).HeaderText = "Equilibrar Val D"
                ChiusuraPAtrimonialiaOng.DataGridCPO.Columns(7).HeaderText = "Un equilibrio Val"
                ChiusuraPAtrimonialiaOng.DataGridCPO.Columns(8).HeaderText = "Equilibrio D"
                ChiusuraPAtrimonialiaOng.DataGridCPO.Columns(8).HeaderText = "Equilibrio D"
                ChiusuraPAtrimonialiaOng.DataGridCPO.Columns(9).HeaderText = "Equilibrio C"
                ChiusuraPAtrimonialiaOng.DataGridCPO.Columns(9).HeaderText = "Equilibrio C"

            Case "PO"

                ChiusuraPAtrimonialiaOng.DataGridCPO.Columns(10).HeaderText = "ONGs Balanza"
                ChiusuraPAtrimonialiaOng.DataGridCPO.Columns(11).HeaderText = "ONGs Balanza"
                ChiusuraPAtrimonialiaOng.DataGridCPO.Columns(12).HeaderText = "ONGs Balanza"
                ChiusuraPAtrimonialiaOng.DataGridCPO.Columns(13).HeaderText = "ONGs Balanza"
                ChiusuraPAtrimonialiaOng.DataGridCPO.Columns(6).HeaderText = "Equilibrar Val D"
                ChiusuraPAtrimonialiaOng.DataGridCPO.Columns(7).HeaderText = "Um balanço Val"
                ChiusuraPAtrimonialiaOng.DataGridCPO.Columns(8).HeaderText = "Balanço D"
                ChiusuraPAtrimonialiaOng.DataGridCPO.Columns(8).HeaderText = "Balanço D"
                ChiusuraPAtrimonialiaOng.DataGridCPO.Columns(9).HeaderText = "Equilíbrio C"
                ChiusuraPAtrimonialiaOng.DataGridCPO.Columns(9).HeaderText = "Equilíbrio C"

            Case "FR"

                ChiusuraPAtrimonialiaOng.DataGridCPO.Columns(10).HeaderText = "Solde ONG"
                ChiusuraPAtrimonialiaOng.DataGridCPO.Columns(11).HeaderText = "Solde ONG"
                ChiusuraPAtrimonialiaOng.DataGridCPO.Columns(12).HeaderText = "Solde ONG"
                ChiusuraPAtrimonialiaOng.DataGridCPO.Columns(13).HeaderText = "Solde ONG"
                ChiusuraPAtrimonialiaOng.DataGridCPO.Columns(6).HeaderText = "Équilibrer Val D"
                ChiusuraPAtrimonialiaOng.DataGridCPO.Columns(7).HeaderText = "Un équilibre Val"
                ChiusuraPAtrimonialiaOng.DataGridCPO.Columns(8).HeaderText = "Solde D"
                ChiusuraPAtrimonialiaOng.DataGridCPO.Columns(8).HeaderText = "Solde D"
                ChiusuraPAtrimonialiaOng.DataGridCPO.Columns(9).HeaderText = "Solde C"
                ChiusuraPAtrimonialiaOng.DataGridCPO.Columns(9).HeaderText = "Solde C"

            Case Else

                ' Fallback branch: with Id_LinguaClient = "IT", or any other value not listed,
                ' columns 10 to 13 read "Saldo Ong". Columns 8 and 9 read "Saldo D €" and "Saldo A
                ' €".
                ChiusuraPAtrimonialiaOng.DataGridCPO.Columns(10).HeaderText = "Saldo Ong"
                ChiusuraPAtrimonialiaOng.DataGridCPO.Columns(11).HeaderText = "Saldo Ong"
                ChiusuraPAtrimonialiaOng.DataGridCPO.Columns(12).HeaderText = "Saldo Ong"
                ChiusuraPAtrimonialiaOng.DataGridCPO.Columns(13).HeaderText = "Saldo Ong"
                ' The Val pair goes on 6 and 7 and the € pair on 8 and 9, the same split as in the
                ' other two closing grids.
                ChiusuraPAtrimonialiaOng.DataGridCPO.Columns(6).HeaderText = "Saldo D Val"
                ChiusuraPAtrimonialiaOng.DataGridCPO.Columns(7).HeaderText = "Saldo A Val"
                ChiusuraPAtrimonialiaOng.DataGridCPO.Columns(8).HeaderText = "Saldo D €"
                ChiusuraPAtrimonialiaOng.DataGridCPO.Columns(8).HeaderText = "Saldo D €"
                ChiusuraPAtrimonialiaOng.DataGridCPO.Columns(9).HeaderText = "Saldo A €"
                ChiusuraPAtrimonialiaOng.DataGridCPO.Columns(9).HeaderText = "Saldo A €"

        End Select
    End Sub


End Module
