' Builds an SQL filter for the error search over the double-entry table, reads the site chosen in
' a combo box, and sets the captions of that search tab in the client's language. StringaFErr
' turns the state of the CheckErr check boxes into a string that begins with AND. The string
' compares against columns of an outer row aliased P, so it fits after a WHERE condition in a
' query whose row under the alias P has the Partitadoppia columns. Choosing a site stores it in
' C_SedeErr and clears most check boxes, so the next filter is empty until a box is checked again.
' Checking the full-check box calls AzzeraCheckErr and then RidimensionaErr while the form is
' disabled.
Imports VB = Microsoft.VisualBasic
Partial Friend Class MovimentiFiltri_Pd
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Does work only when the full-check box is now checked; unchecking it does nothing here. The
    ''' form shows the wait cursor and is disabled while AzzeraCheckErr and RidimensionaErr run, so
    ''' other boxes cannot be clicked in between. Cursor and Enabled are set back after both calls
    ''' have returned.
    ''' </summary>
    Private Sub CheckErrT_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckErrT.Click
        If CheckErrT.CheckState = System.Windows.Forms.CheckState.Checked Then
            Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
            Me.Enabled = False
            AzzeraCheckErr()
            RidimensionaErr()
            Me.Cursor = System.Windows.Forms.Cursors.Default
            Me.Enabled = True
        End If

    End Sub
    ''' <summary>
    ''' Returns an SQL fragment for the checked error boxes, or an empty string when none is
    ''' checked. Each branch assigns MyStringa instead of appending to it, so only the last checked
    ''' box in the order 1, 2, 3, 4, 5, 6, 8, 9, 10, 11, 7, T decides the result. For example, with
    ''' CheckErr1 and CheckErr5 both checked, only the project test of CheckErr5 is returned.
    ''' CheckErr2 is also read inside the 7 and T branches, where it adds the currency balance test.
    ''' </summary>
    Private Function StringaFErr() As String
        Dim MyStringa As String
        MyStringa = ""

        ' Euro balance: sums deposits minus withdrawals over every row with the same
        ' NumeroTransazione and IdSede as P, and keeps P when the total is not zero. A transaction
        ' with 100 deposited and 90 withdrawn sums to 10, so all its rows match. If the sum is
        ' NULL, the comparison is unknown and the row is not kept.
        If CheckErr1.CheckState = System.Windows.Forms.CheckState.Checked Then

            MyStringa = "AND NOT"
            MyStringa = MyStringa & vbCrLf & "(SELECT Sum(Eurodepositi-Europrelievi) FROM Partitadoppia P1"
            MyStringa = MyStringa & vbCrLf & "         WHere NumeroTransazione = P.NumeroTransazione"
            MyStringa = MyStringa & vbCrLf & "         AND IdSede=P.IdSede"
            MyStringa = MyStringa & vbCrLf & ") =0"
        End If

        ' Same balance test, summed on the Importo columns instead of the euro columns.
        If CheckErr2.CheckState = System.Windows.Forms.CheckState.Checked Then
            MyStringa = "AND NOT"
            MyStringa = MyStringa & vbCrLf & "(SELECT Sum(Importodepositi-Importoprelievi) FROM Partitadoppia P1"
            MyStringa = MyStringa & vbCrLf & "         WHere NumeroTransazione = P.NumeroTransazione"
            MyStringa = MyStringa & vbCrLf & "         AND IdSede=P.IdSede"
            MyStringa = MyStringa & vbCrLf & ") =0"
        End If

        ' Keeps rows whose own euro deposit plus euro withdrawal is zero. The scalar subquery
        ' finds the row by IdTransazione, so it relies on that column picking out a single row.
        If CheckErr3.CheckState = System.Windows.Forms.CheckState.Checked Then
            MyStringa = "AND "
            MyStringa = MyStringa & vbCrLf & "(SELECT (Eurodepositi+Europrelievi) FROM Partitadoppia P1"
            MyStringa = MyStringa & vbCrLf & "         WHere IdTransazione = P.IdTransazione"
            MyStringa = MyStringa & vbCrLf & ") =0"
        End If

        ' Keeps rows with no account or no group, treating a zero id the same as NULL.
        If CheckErr4.CheckState = System.Windows.Forms.CheckState.Checked Then
            MyStringa = "AND "
            MyStringa = MyStringa & vbCrLf & "(P.IdConto =0"
            MyStringa = MyStringa & vbCrLf & " OR P.IdConto Is NULL"
            MyStringa = MyStringa & vbCrLf & " OR P.IdGruppo =0"
            MyStringa = MyStringa & vbCrLf & " OR P.IdGruppo Is NULL"

            MyStringa = MyStringa & vbCrLf & ") "
        End If

        ' Keeps rows whose pair of account and project has no row in Conti. This includes rows
        ' where either id is NULL, because the equality then never holds.
        If CheckErr5.CheckState = System.Windows.Forms.CheckState.Checked Then
            MyStringa = "AND NOT EXISTS"
            MyStringa = MyStringa & vbCrLf & "(SELECT IdProgetto FROM Conti"
            MyStringa = MyStringa & vbCrLf & "  WHERE IdConto = P.IdConto"
            MyStringa = MyStringa & vbCrLf & "  AND IdProgetto = P.IdProgetto"
            MyStringa = MyStringa & vbCrLf & ") "
        End If

        ' Keeps every row of a transaction in which some row uses an account listed in
        ' TipoAnagrafica but has no contact, meaning zero or NULL.
        If CheckErr6.CheckState = System.Windows.Forms.CheckState.Checked Then
            MyStringa = "AND  EXISTS"
            MyStringa = MyStringa & vbCrLf & "  (SELECT IdTransazione "
            MyStringa = MyStringa & vbCrLf & "  FROM PartitaDoppia T INNER JOIN TipoAnagrafica TA ON T.IdConto=TA.Idconto"
            MyStringa = MyStringa & vbCrLf & "  WHERE T.IdTransazione = P.IdTransazione"

            MyStringa = MyStringa & vbCrLf & "  And (T.idcontatto=0 Or T.idcontatto Is null)"
            MyStringa = MyStringa & vbCrLf & ") "

        End If


        ' The reverse of the previous test: the row names a contact but its account is not listed
        ' in TipoAnagrafica. The > 0 comparison leaves out rows whose contact is NULL.
        If CheckErr8.CheckState = System.Windows.Forms.CheckState.Checked Then
            MyStringa = " And (P.idcontatto> 0)"
            MyStringa = MyStringa & vbCrLf & " AND  NOT EXISTS"
            MyStringa = MyStringa & vbCrLf & "  (SELECT IdConto FROM TipoAnagrafica T"
            MyStringa = MyStringa & vbCrLf & "  WHERE T.IdConto = P.IdConto"
            MyStringa = MyStringa & vbCrLf & ") "
        End If


        ' Required-field test: any id column is zero or NULL, any of the three dates is NULL, or
        ' the description is NULL or shorter than two characters. The missing-contact test of
        ' CheckErr6 is joined to this group with OR inside the outer parentheses.
        If CheckErr9.CheckState = System.Windows.Forms.CheckState.Checked Then
            MyStringa = " And ("

            MyStringa = MyStringa & vbCrLf & "( "

            MyStringa = MyStringa & vbCrLf & " P.idconto = 0 "
            MyStringa = MyStringa & vbCrLf & " or "

            MyStringa = MyStringa & vbCrLf & " P.idconto is null "
            MyStringa = MyStringa & vbCrLf & " or "

            MyStringa = MyStringa & vbCrLf & " P.idValuta = 0 "
            MyStringa = MyStringa & vbCrLf & " or "

            MyStringa = MyStringa & vbCrLf & " P.idValuta is null "
            MyStringa = MyStringa & vbCrLf & " or "

            MyStringa = MyStringa & vbCrLf & " P.idsedecompetenza = 0 "
            MyStringa = MyStringa & vbCrLf & " or "

            MyStringa = MyStringa & vbCrLf & " P.idsedecompetenza IS NULL "
            MyStringa = MyStringa & vbCrLf & " or "

            MyStringa = MyStringa & vbCrLf & " P.idgruppo = 0 "
            MyStringa = MyStringa & vbCrLf & " or "

            MyStringa = MyStringa & vbCrLf & " P.idgruppo is null "
            MyStringa = MyStringa & vbCrLf & " or "

            MyStringa = MyStringa & vbCrLf & " P.idprogetto = 0 "
            MyStringa = MyStringa & vbCrLf & " or "

            MyStringa = MyStringa & vbCrLf & " P.idprogetto is null "
            MyStringa = MyStringa & vbCrLf & " or "

            MyStringa = MyStringa & vbCrLf & " P.idprogettorendiconto = 0 "
            MyStringa = MyStringa & vbCrLf & " or "

            MyStringa = MyStringa & vbCrLf & " P.idprogettorendiconto is null "
            MyStringa = MyStringa & vbCrLf & " or "


            MyStringa = MyStringa & vbCrLf & " P.DataFattura is null "
            MyStringa = MyStringa & vbCrLf & " or "

            MyStringa = MyStringa & vbCrLf & " P.DataReport is null "
            MyStringa = MyStringa & vbCrLf & " or "

            MyStringa = MyStringa & vbCrLf & " P.DataTransazione is null "
            MyStringa = MyStringa & vbCrLf & " or "

            MyStringa = MyStringa & vbCrLf & " P.Description is null "
            MyStringa = MyStringa & vbCrLf & " or "

            ' Len here belongs to the SQL text and is evaluated by the database, not by VB.
            MyStringa = MyStringa & vbCrLf & " Len(P.Description) < 2"

            MyStringa = MyStringa & vbCrLf & ") "


            ' Appended after the closing bracket of the field group, so a row matches on either
            ' missing fields or a missing contact in its transaction.
            MyStringa = MyStringa & vbCrLf & "OR  EXISTS"
            MyStringa = MyStringa & vbCrLf & "  (SELECT IdTransazione "
            MyStringa = MyStringa & vbCrLf & "  FROM PartitaDoppia T INNER JOIN TipoAnagrafica TA ON T.IdConto=TA.Idconto"
            MyStringa = MyStringa & vbCrLf & "  WHERE T.IdTransazione = P.IdTransazione"
            MyStringa = MyStringa & vbCrLf & "  And (T.idcontatto=0 Or T.idcontatto Is null)"
            MyStringa = MyStringa & vbCrLf & ") "

            MyStringa = MyStringa & vbCrLf & " )"
        End If

        ' Keeps rows that carry both a euro deposit and a euro withdrawal greater than zero.
        If CheckErr10.CheckState = System.Windows.Forms.CheckState.Checked Then
            MyStringa = " And (P.Eurodepositi > 0 and P.EuroPrelievi> 0) "
        End If

        ' This branch writes to the database each time the fragment is built, before the filter
        ' text is returned.
        If CheckErr11.CheckState = System.Windows.Forms.CheckState.Checked Then
            ' Clears Badge on rows dated after Id_DataBilancio whose account is not in ContiBadge.
            ' The date reaches the SQL text through StringaData.
            cn.Execute("Update Partitadoppia set Badge = null WHERE NOT EXISTS (SELECT IdConto FROM ContiBadge T  WHERE T.IdConto = Partitadoppia.IdConto) AND DataTransazione > " & StringaData(Id_DataBilancio))
            ' Badge mismatch: a row without a badge on an account that is in ContiBadge, or a row
            ' with a badge on an account that is not. Because of the update just above, the second
            ' case can still match only rows not dated after Id_DataBilancio, such as older rows
            ' or rows with a NULL date.
            MyStringa = " And ("
            MyStringa = MyStringa & vbCrLf & " ((P.Badge Is Null)"
            MyStringa = MyStringa & vbCrLf & " AND  EXISTS"
            MyStringa = MyStringa & vbCrLf & "  (SELECT IdConto FROM ContiBadge T  WHERE T.IdConto = P.IdConto)  ) "
            MyStringa = MyStringa & vbCrLf & "OR ((NOT P.Badge Is Null)"
            MyStringa = MyStringa & vbCrLf & " AND NOT EXISTS"
            MyStringa = MyStringa & vbCrLf & "  (SELECT IdConto FROM ContiBadge T  WHERE T.IdConto = P.IdConto))"
            MyStringa = MyStringa & vbCrLf & ") "

        End If

        ' Combined test: a single parenthesised OR chain. It covers the euro balance, the currency
        ' balance when CheckErr2 is also checked, the project test, both registry tests, the
        ' required fields, and rows with both sides above zero. It leaves out the zero-euro-amount
        ' test of CheckErr3 and the badge test of CheckErr11.
        If CheckErr7.CheckState = System.Windows.Forms.CheckState.Checked Then
            MyStringa = "AND ("

            MyStringa = MyStringa & vbCrLf & "NOT (SELECT Sum(Eurodepositi-Europrelievi) FROM Partitadoppia P1"
            MyStringa = MyStringa & vbCrLf & "         WHere NumeroTransazione = P.NumeroTransazione"
            MyStringa = MyStringa & vbCrLf & "         AND IdSede=P.IdSede"
            MyStringa = MyStringa & vbCrLf & ") =0"

            ' The only place where another box changes the text of this branch: with CheckErr2
            ' checked, the currency balance is ORed in.
            If CheckErr2.CheckState = System.Windows.Forms.CheckState.Checked Then
                MyStringa = MyStringa & vbCrLf & "OR NOT (SELECT Sum(Importodepositi-Importoprelievi) FROM Partitadoppia P1"

                MyStringa = MyStringa & vbCrLf & "         WHere NumeroTransazione = P.NumeroTransazione"
                MyStringa = MyStringa & vbCrLf & "         AND IdSede=P.IdSede"
                MyStringa = MyStringa & vbCrLf & ") =0"
            End If


            ' Same project test as CheckErr5, here as one more alternative of the chain.
            MyStringa = MyStringa & vbCrLf & "OR NOT EXISTS (SELECT IdProgetto FROM Conti"
            MyStringa = MyStringa & vbCrLf & "  WHERE IdConto = P.IdConto"
            MyStringa = MyStringa & vbCrLf & "  AND IdProgetto = P.IdProgetto"
            MyStringa = MyStringa & vbCrLf & ") "


            MyStringa = MyStringa & vbCrLf & " OR  EXISTS (SELECT IdTransazione "
            MyStringa = MyStringa & vbCrLf & "  FROM PartitaDoppia T INNER JOIN TipoAnagrafica TA ON T.IdConto=TA.Idconto"
            MyStringa = MyStringa & vbCrLf & "  WHERE T.IdTransazione = P.IdTransazione"
            MyStringa = MyStringa & vbCrLf & "  And (T.idcontatto=0 Or T.idcontatto Is null)"
            MyStringa = MyStringa & vbCrLf & ") "

            ' The brackets keep the AND of a present contact and a missing registry together, so
            ' it does not bind with neighbouring ORs.
            MyStringa = MyStringa & vbCrLf & " OR ( (P.idcontatto> 0)"
            MyStringa = MyStringa & vbCrLf & "     AND  NOT EXISTS"
            MyStringa = MyStringa & vbCrLf & "     (SELECT IdConto FROM TipoAnagrafica T"
            MyStringa = MyStringa & vbCrLf & "     WHERE T.IdConto = P.IdConto"
            MyStringa = MyStringa & vbCrLf & "     ) "
            MyStringa = MyStringa & vbCrLf & ") "

            ' From here the required fields are ORed directly into the outer parentheses, without
            ' the inner group that CheckErr9 uses.
            MyStringa = MyStringa & vbCrLf & " OR "

            MyStringa = MyStringa & vbCrLf & " P.idconto = 0 "
            MyStringa = MyStringa & vbCrLf & " or "

            MyStringa = MyStringa & vbCrLf & " P.idconto is null "
            MyStringa = MyStringa & vbCrLf & " or "

            MyStringa = MyStringa & vbCrLf & " P.idValuta = 0 "
            MyStringa = MyStringa & vbCrLf & " or "

            MyStringa = MyStringa & vbCrLf & " P.idValuta is null "
            MyStringa = MyStringa & vbCrLf & " or "

            MyStringa = MyStringa & vbCrLf & " P.idsedecompetenza = 0 "
            MyStringa = MyStringa & vbCrLf & " or "

            MyStringa = MyStringa & vbCrLf & " P.idsedecompetenza IS NULL "
            MyStringa = MyStringa & vbCrLf & " or "

            MyStringa = MyStringa & vbCrLf & " P.idgruppo = 0 "
            MyStringa = MyStringa & vbCrLf & " or "

            MyStringa = MyStringa & vbCrLf & " P.idgruppo is null "
            MyStringa = MyStringa & vbCrLf & " or "

            MyStringa = MyStringa & vbCrLf & " P.idprogetto = 0 "
            MyStringa = MyStringa & vbCrLf & " or "

            MyStringa = MyStringa & vbCrLf & " P.idprogetto is null "
            MyStringa = MyStringa & vbCrLf & " or "

            MyStringa = MyStringa & vbCrLf & " P.idprogettorendiconto = 0 "
            MyStringa = MyStringa & vbCrLf & " or "

            MyStringa = MyStringa & vbCrLf & " P.idprogettorendiconto is null "
            MyStringa = MyStringa & vbCrLf & " or "


            MyStringa = MyStringa & vbCrLf & " P.DataFattura is null "
            MyStringa = MyStringa & vbCrLf & " or "

            MyStringa = MyStringa & vbCrLf & " P.DataReport is null "
            MyStringa = MyStringa & vbCrLf & " or "

            MyStringa = MyStringa & vbCrLf & " P.DataTransazione is null "
            MyStringa = MyStringa & vbCrLf & " or "

            MyStringa = MyStringa & vbCrLf & " P.Description is null "
            MyStringa = MyStringa & vbCrLf & " or "

            MyStringa = MyStringa & vbCrLf & " Len(P.Description) < 2"


            ' Same test as CheckErr10, closing the chain.
            MyStringa = MyStringa & vbCrLf & " OR (P.Eurodepositi > 0 and P.EuroPrelievi> 0)"

            MyStringa = MyStringa & vbCrLf & " )"
        End If

        ' Full check: the same OR chain as CheckErr7, plus the zero-euro-amount test of CheckErr3.
        ' Because it is tested last, it overrides every other box when checked.
        If CheckErrT.CheckState = System.Windows.Forms.CheckState.Checked Then
            MyStringa = "AND ("

            MyStringa = MyStringa & vbCrLf & "NOT (SELECT Sum(Eurodepositi-Europrelievi) FROM Partitadoppia P1"
            MyStringa = MyStringa & vbCrLf & "         WHere NumeroTransazione = P.NumeroTransazione"
            MyStringa = MyStringa & vbCrLf & "         AND IdSede=P.IdSede"
            MyStringa = MyStringa & vbCrLf & ") =0"

            If CheckErr2.CheckState = System.Windows.Forms.CheckState.Checked Then
                MyStringa = MyStringa & vbCrLf & "OR NOT (SELECT Sum(Importodepositi-Importoprelievi) FROM Partitadoppia P1"

                MyStringa = MyStringa & vbCrLf & "         WHere NumeroTransazione = P.NumeroTransazione"
                MyStringa = MyStringa & vbCrLf & "         AND IdSede=P.IdSede"
                MyStringa = MyStringa & vbCrLf & ") =0"
            End If

            ' As in CheckErr3, this scalar subquery expects IdTransazione to select a single row.
            MyStringa = MyStringa & vbCrLf & "OR (SELECT (Eurodepositi+Europrelievi) FROM Partitadoppia P1"
            MyStringa = MyStringa & vbCrLf & "         WHere IdTransazione = P.IdTransazione"
            MyStringa = MyStringa & vbCrLf & ") =0"

            MyStringa = MyStringa & vbCrLf & "OR NOT EXISTS (SELECT IdProgetto FROM Conti"
            MyStringa = MyStringa & vbCrLf & "  WHERE IdConto = P.IdConto"
            MyStringa = MyStringa & vbCrLf & "  AND IdProgetto = P.IdProgetto"
            MyStringa = MyStringa & vbCrLf & ") "


            MyStringa = MyStringa & vbCrLf & " OR  EXISTS"
            MyStringa = MyStringa & vbCrLf & "  (SELECT IdTransazione "
            MyStringa = MyStringa & vbCrLf & "  FROM PartitaDoppia T INNER JOIN TipoAnagrafica TA ON T.IdConto=TA.Idconto"
            MyStringa = MyStringa & vbCrLf & "  WHERE T.IdTransazione = P.IdTransazione"
            MyStringa = MyStringa & vbCrLf & "  And (T.idcontatto=0 Or T.idcontatto Is null)"
            MyStringa = MyStringa & vbCrLf & ") "

            MyStringa = MyStringa & vbCrLf & " OR ( (P.idcontatto> 0)"
            MyStringa = MyStringa & vbCrLf & "     AND  NOT EXISTS"
            MyStringa = MyStringa & vbCrLf & "     (SELECT IdConto FROM TipoAnagrafica T"
            MyStringa = MyStringa & vbCrLf & "     WHERE T.IdConto = P.IdConto"
            MyStringa = MyStringa & vbCrLf & "     ) "
            MyStringa = MyStringa & vbCrLf & ") "

            MyStringa = MyStringa & vbCrLf & " OR "

            MyStringa = MyStringa & vbCrLf & " P.idconto = 0 "
            MyStringa = MyStringa & vbCrLf & " or "

            MyStringa = MyStringa & vbCrLf & " P.idconto is null "
            MyStringa = MyStringa & vbCrLf & " or "

            MyStringa = MyStringa & vbCrLf & " P.idValuta = 0 "
            MyStringa = MyStringa & vbCrLf & " or "

            MyStringa = MyStringa & vbCrLf & " P.idValuta is null "
            MyStringa = MyStringa & vbCrLf & " or "

            MyStringa = MyStringa & vbCrLf & " P.idsedecompetenza = 0 "
            MyStringa = MyStringa & vbCrLf & " or "

            MyStringa = MyStringa & vbCrLf & " P.idsedecompetenza IS NULL "
            MyStringa = MyStringa & vbCrLf & " or "

            MyStringa = MyStringa & vbCrLf & " P.idgruppo = 0 "
            MyStringa = MyStringa & vbCrLf & " or "

            MyStringa = MyStringa & vbCrLf & " P.idgruppo is null "
            MyStringa = MyStringa & vbCrLf & " or "

            MyStringa = MyStringa & vbCrLf & " P.idprogetto = 0 "
            MyStringa = MyStringa & vbCrLf & " or "

            MyStringa = MyStringa & vbCrLf & " P.idprogetto is null "
            MyStringa = MyStringa & vbCrLf & " or "

            MyStringa = MyStringa & vbCrLf & " P.idprogettorendiconto = 0 "
            MyStringa = MyStringa & vbCrLf & " or "

            MyStringa = MyStringa & vbCrLf & " P.idprogettorendiconto is null "
            MyStringa = MyStringa & vbCrLf & " or "


            MyStringa = MyStringa & vbCrLf & " P.DataFattura is null "
            MyStringa = MyStringa & vbCrLf & " or "

            MyStringa = MyStringa & vbCrLf & " P.DataReport is null "
            MyStringa = MyStringa & vbCrLf & " or "

            MyStringa = MyStringa & vbCrLf & " P.DataTransazione is null "
            MyStringa = MyStringa & vbCrLf & " or "

            MyStringa = MyStringa & vbCrLf & " P.Description is null "
            MyStringa = MyStringa & vbCrLf & " or "

            MyStringa = MyStringa & vbCrLf & " Len(P.Description) < 2"

            MyStringa = MyStringa & vbCrLf & " OR "
            MyStringa = MyStringa & vbCrLf & " (P.Eurodepositi > 0 and P.EuroPrelievi> 0)"
            MyStringa = MyStringa & vbCrLf & " )"
        End If

        ' The result is the last fragment built, or an empty string when no box was checked.
        StringaFErr = MyStringa

    End Function
    ''' <summary>
    ''' Sets the captions of the error tab and its labels from Id_LinguaClient. It has no effect on
    ''' the filter text, which stays the same in every language.
    ''' </summary>
    Private Sub TraduciCheckErr()


        Select Case Id_LinguaClient

            Case "EN"
                Label79.Text = "Check in Currency"
                Label78.Text = "Missing Required ID"
                Label80.Text = "Check in €"
                TabPage7.Text = "Troubleshooting the Double Entry"
                Label77.Text = "Missing Account"
                Label75.Text = "Wrong project"
                Label76.Text = "Missing registry"
                Label74.Text = "Deb/Creditor code, exists and not needed"
                Label73.Text = "Missing Amount €"
                Label72.Text = "Check all"
                Label71.Text = "Everything excluding not Converted"
                Label70.Text = "Debit and Credit > 0"

            Case "ES"
                Label79.Text = "Llegada moneda"
                Label78.Text = "Falta necesita ID"
                Label80.Text = "Llegada €"
                TabPage7.Text = "Buscar errores del Partido Doble"
                Label77.Text = "Falta Cuenta"
                Label75.Text = "Proyecto incorrecto"
                Label76.Text = "Registro que falta"
                Label74.Text = "Código Deb/Acreedores, existe no necesitaba"
                Label73.Text = "Monto Missing €"
                Label72.Text = "Marque todas las"
                Label71.Text = "No todo € Construcción"
                Label70.Text = "Débito y Crédito > 0"

            Case "PO"
                Label79.Text = "Quadrature Taxa"
                Label78.Text = "Falta Id Obrigatório"
                Label80.Text = "Quadrature €"
                TabPage7.Text = "Pesquisa Errors no Duplo"
                Label77.Text = "Faltando Conta"
                Label75.Text = "Projeto incorreta"
                Label76.Text = "Registo em falta"
                Label74.Text = "Existe Cre/Devedores, mas não é necessário"
                Label73.Text = "Faltando Montante €"
                Label72.Text = "Marcar tudo"
                Label71.Text = "Nem tudo Convertido €"
                Label70.Text = "Débito e Crédito > 0"

            Case "FR"
                Label79.Text = "Quadrature Taux"
                Label78.Text = "Manque Id requis"
                Label80.Text = "Quadrature €"
                TabPage7.Text = "Recherche erreurs dans le Contabilite"
                Label77.Text = "Compte manquant"
                Label75.Text = "Projet incorrecte"
                Label76.Text = "Registre manquante"
                Label74.Text = "Déb/Créancier existe, mais ne est pas nécessaire"
                Label73.Text = "Manquant Montant €"
                Label72.Text = "Cocher tout"
                Label71.Text = "Tout ne Converti esclui"
                Label70.Text = "Débit et crédit > 0"

            ' Any code other than EN, ES, PO or FR, including an empty one, gets the Italian
            ' captions.
            Case Else

                Label79.Text = "Quadratura in Valuta"
                Label78.Text = "Mancano Campi Obbligatori"
                Label80.Text = "Quadratura in €"
                TabPage7.Text = "Ricerca errori nella Partita Doppia"
                Label77.Text = "Manca Conto"
                Label75.Text = "Progetto errato"
                Label76.Text = "Manca anagrafica"
                Label74.Text = "Esiste anagrafica, ma non serve"
                Label73.Text = "Manca Importo €"
                Label72.Text = "Controlla Tutto"
                Label71.Text = "Tutto escluso Conv.in €"
                Label70.Text = "Dare e Avere > 0"

        End Select
    End Sub
    ''' <summary>
    ''' Runs only when the user commits a choice in the site list.
    ''' </summary>
    Private Sub DcSedeErr_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DcSedeErr.SelectionChangeCommitted
        If DcSedeErr.SelectedValue Is Nothing Then Exit Sub 'esce se non ci sono C_sede
        C_SedeErr = DcSedeErr.SelectedValue
        ' Writes back the display text of the chosen item, so the box shows the name while
        ' C_SedeErr holds the value.
        DcSedeErr.Text = DcSedeErr.GetItemText(DcSedeErr.SelectedItem)

        ' Clears the full check and boxes 1 to 10, so StringaFErr builds an empty fragment for the
        ' new site until a box is checked again. CheckErr11 keeps its state. Unchecking CheckErrT
        ' does no work in its Click handler, which acts only on a checked state.
        CheckErrT.CheckState = System.Windows.Forms.CheckState.Unchecked
        CheckErr1.CheckState = System.Windows.Forms.CheckState.Unchecked
        CheckErr2.CheckState = System.Windows.Forms.CheckState.Unchecked
        CheckErr3.CheckState = System.Windows.Forms.CheckState.Unchecked
        CheckErr4.CheckState = System.Windows.Forms.CheckState.Unchecked
        CheckErr5.CheckState = System.Windows.Forms.CheckState.Unchecked
        CheckErr6.CheckState = System.Windows.Forms.CheckState.Unchecked
        CheckErr7.CheckState = System.Windows.Forms.CheckState.Unchecked
        CheckErr8.CheckState = System.Windows.Forms.CheckState.Unchecked
        CheckErr9.CheckState = System.Windows.Forms.CheckState.Unchecked
        CheckErr10.CheckState = System.Windows.Forms.CheckState.Unchecked


    End Sub
    ''' <summary>
    ''' Enter (13) and Tab (9) are marked handled, so the combo box does not process them further;
    ''' other keys pass through unchanged.
    ''' </summary>
    Private Sub DcSedeErr_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DcSedeErr.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then

            e.Handled = True
            If Not IsNt(C_SedeErr) Then

            End If
        End If
    End Sub
    ''' <summary>
    ''' Delete is caught in KeyUp because it produces no character for KeyPress. Pressing it sets
    ''' C_SedeErr to 0 and empties the text, so the stored site and the visible box agree.
    ''' </summary>
    Private Sub DcSedeErr_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DcSedeErr.KeyUp
        Dim KeyCode As Short = eventArgs.KeyCode

        If KeyCode = System.Windows.Forms.Keys.Delete Then
            C_SedeErr = 0
            DcSedeErr.Text = ""
        End If

    End Sub
End Class
