' A form for correcting a transfer that fills its combo boxes from the database and puts back the
' current selection from stored IDs. Each loader builds a SQL string in the shared sql variable
' and passes it to CaricaCB with display and key columns. It then looks up the display text for
' the stored ID with CaricaValore. The C_ fields hold the shared state: Carica_Conti and
' Carica_Conti_spese both rebuild DcSpese from C_ProgettoRendiconto and reselect C_ContoSpese, and
' Carica_CoFinanziatore filters by C_ContoSpese, so that account must be set before it runs.
' Azzera puts placeholder texts and zero amounts back and clears the stored IDs.
Partial Friend Class TransfersALocoCorrezione
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' These IDs are Doubles that get joined straight into SQL text. C_ProgettoRendiconto is also
    ''' compared with 10000001 to decide whether project-specific expense accounts join the list.
    ''' </summary>
    Dim C_ProgettoRendiconto As Double
    Dim C_idgruppo1 As Double
    Dim C_idgruppo2 As Double
    Dim C_sede_1 As Double
    Dim C_contobanca As Double
    Dim C_ContoSpese As Double
    Dim C_Valuta_1 As Double
    Dim C_Contatto As Double
    Dim C_tasso, C_Transferred, C_received, C_bank As Decimal

    Public WithEvents TransfersChargeValuta As TextBox
    Public WithEvents ExchangeRate As TextBox
    Public WithEvents AmountInCurrency As TextBox
    Public WithEvents DataCombo2 As ComboBox
    Public WithEvents Idsede_1 As TextBox
    Public WithEvents grossTransferred As TextBox
    Public WithEvents Transfercharges As TextBox
    Public WithEvents NetTransferred As TextBox
    Public WithEvents Iddate As TextBox
    Public WithEvents Numerotransazione As TextBox
    Public WithEvents DataCombo4 As ComboBox
    Public WithEvents DCBanca1 As ComboBox
    Public WithEvents DcSpese As ComboBox
    Public WithEvents ComboSede As ComboBox
    Public WithEvents DcProgetto As ComboBox

    Public Sub New()
        InitializeComponent()
    End Sub


    Private Sub Carica_CoFinanziatore()
        ' With no expense account there is no idconto for the join to filter on, so DataCombo4
        ' keeps its current items.
        If IsNothing.IsNt(C_ContoSpese) = True Then Exit Sub

        sql = "SELECT  contatti.IdContatto as idcontatto, NomeSocietà as NomeSocietà From contatti"
        sql = sql & vbCrLf & " inner join BudgetsCoFinanziati on BudgetsCoFinanziati.idcontatto = contatti.idcontatto"
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & " BudgetsCoFinanziati.idconto =" & C_ContoSpese

        ' A contact with several BudgetsCoFinanziati rows for the same account would appear more
        ' than once; grouping by id and name lists each company once.
        sql = sql & vbCrLf & " group by  contatti.IdContatto, NomeSocietà "
        sql = sql & vbCrLf & " ORDER BY NomeSocietà"

        CaricaCB(DataCombo4, sql, "nomesocietà", "idcontatto")
        On Error Resume Next
        If IsNothing.IsNt(C_Contatto) = False Then
            ' The selection is restored by setting the display text, not the key, so it only
            ' matches if CaricaValore returns the same name the combo shows.
            DataCombo4.Text = CaricaValore("contatti", "nomesocietà", "idcontatto", C_Contatto)
            On Error Resume Next
        End If

    End Sub

    Private Sub Carica_Conti()
        ' The shared filter string drops report codes ending in .0 or .00. It is set before any
        ' query is built here.
        ApriDbSede.Stringa = " and not (ContoReport like '%.0')  and not (ContoReport like '%.00')"

        sql = "select "
        sql = sql & vbCrLf & " conti.IdConto, "
        sql = sql & vbCrLf & " NomeConto + ' ' +  contoreport as NomeConto,"
        sql = sql & vbCrLf & " conti.IdProgetto,"
        sql = sql & vbCrLf & " conti.IdGruppoCoge,"
        sql = sql & vbCrLf & " conti.IDTipoConto, "
        sql = sql & vbCrLf & " conti.idmastro,  "
        sql = sql & vbCrLf & " gruppicoge.budgetitem, "
        sql = sql & vbCrLf & " conti.idchiave "
        sql = sql & vbCrLf & " from conti "
        sql = sql & vbCrLf & " inner join  gruppicoge on conti.idgruppocoge=gruppicoge.idgruppo "
        sql = sql & vbCrLf & " where "

        ' StringaIdGruppoCogeBanca supplies the body of the WHERE clause, so the "and" added next
        ' only works if it returns a complete condition.
        sql = sql & StringaIdGruppoCogeBanca("Conti")

        sql = sql & vbCrLf & " and not contoreport like '%.0'"

        sql = sql & vbCrLf & " ORDER BY  NomeConto + ' ' +  contoreport "

        CaricaCB(DCBanca1, sql, "NomeConto", "idconto")
        On Error Resume Next
        ' The bank text is looked up with the same "nomeconto + ' ' + contoreport" expression the
        ' query shows, so the two strings can match.
        If IsNothing.IsNt(C_contobanca) = False Then DCBanca1.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_contobanca)

        'conti spese front office
        sql = "select "
        sql = sql & vbCrLf & " IdConto, "
        sql = sql & vbCrLf & " NomeConto + ' ' +  contoreport as NomeConto,"
        sql = sql & vbCrLf & " IdProgetto,"

        sql = sql & vbCrLf & " IdGruppoCoge,"
        sql = sql & vbCrLf & " conti.IDTipoConto, "
        sql = sql & vbCrLf & " conti.idmastro,  "
        sql = sql & vbCrLf & " gruppicoge.budgetitem"
        sql = sql & vbCrLf & " from conti "
        sql = sql & vbCrLf & " inner join  gruppicoge on conti.idgruppocoge=gruppicoge.idgruppo "
        sql = sql & vbCrLf & " WHERE  "

        ' The parentheses keep the base group separate from the optional OR branch. For example,
        ' C_ProgettoRendiconto = 10000005 also adds that project's accounts with idmastro at most
        ' 4, while 10000001 or less adds nothing more.
        sql = sql & vbCrLf & " (conti.idmastro = 4"
        sql = sql & vbCrLf & " and conti.idprogetto = 10000001"
        sql = sql & vbCrLf & " and not conti.contoreport like '%.0')"
        If IsNothing.IsNt(C_ProgettoRendiconto) = False And C_ProgettoRendiconto > 10000001 Then
            sql = sql & vbCrLf & " or "
            sql = sql & vbCrLf & " (conti.idprogetto = " & C_ProgettoRendiconto
            sql = sql & vbCrLf & " and not conti.contoreport like '%.0'"
            sql = sql & vbCrLf & " and  not conti.idmastro>4)"
        End If

        sql = sql & vbCrLf & " ORDER BY  NomeConto + ' ' +  contoreport "

        CaricaCB(DcSpese, sql, "NomeConto", "idconto")
        On Error Resume Next
        If IsNothing.IsNt(C_ContoSpese) = False Then DcSpese.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_ContoSpese)
    End Sub

    Private Sub Carica_Conti_spese()

        'conti spese front office
        sql = "select "
        sql = sql & vbCrLf & " IdConto, "
        sql = sql & vbCrLf & " NomeConto + ' ' +  contoreport as NomeConto,"
        sql = sql & vbCrLf & " IdProgetto,"

        sql = sql & vbCrLf & " IdGruppoCoge,"
        sql = sql & vbCrLf & " conti.IDTipoConto, "
        sql = sql & vbCrLf & " conti.idmastro,  "
        sql = sql & vbCrLf & " gruppicoge.budgetitem"
        sql = sql & vbCrLf & " from conti "
        sql = sql & vbCrLf & " inner join  gruppicoge on conti.idgruppocoge=gruppicoge.idgruppo "
        sql = sql & vbCrLf & " WHERE  "

        ' Like with no wildcard works as an equality test on the lowercased company name. For that
        ' one name, the first group is chosen by a budget item starting with 050.030 instead of
        ' idmastro = 4.
        If Not LCase(Nome_Azienda) Like "emergency" Then
            sql = sql & vbCrLf & " (conti.idmastro = 4"
        Else
            sql = sql & vbCrLf & " (gruppicoge.budgetitem like '050.030%'"
        End If
        sql = sql & vbCrLf & " and conti.idprogetto = 10000001"
        sql = sql & vbCrLf & " and not conti.contoreport like '%.0'"
        ' Unlike Carica_Conti, this also limits the base group to idmastro 4 or lower.
        sql = sql & vbCrLf & " and  not conti.idmastro>4)"
        If IsNothing.IsNt(C_ProgettoRendiconto) = False And C_ProgettoRendiconto > 10000001 Then
            sql = sql & vbCrLf & " or "
            sql = sql & vbCrLf & " (conti.idprogetto = " & C_ProgettoRendiconto
            sql = sql & vbCrLf & " and not conti.contoreport like '%.0'"
            sql = sql & vbCrLf & " and  not conti.idmastro>4)"
        End If

        sql = sql & vbCrLf & " ORDER BY  NomeConto + ' ' +  contoreport "

        CaricaCB(DcSpese, sql, "NomeConto", "idconto")
        On Error Resume Next
        ' Reselects the stored expense account after the list is reloaded, since CaricaCB replaces
        ' the items.
        If IsNothing.IsNt(C_ContoSpese) = False Then DcSpese.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_ContoSpese)


    End Sub

    Private Sub Azzera()

        Iddate.Text = ""
        ' "Seleziona" is the placeholder text shown when nothing is chosen.
        DcProgetto.Text = "Seleziona"
        DCBanca1.Text = "Seleziona"

        DcSpese.Text = "Seleziona"
        DcSpese.Text = "Seleziona"
        DCBanca1.Text = "Seleziona"
        ComboSede.Text = "Seleziona"

        DataCombo2.Text = "Seleziona"

        Numerotransazione.Text = ""
        ' The defaults use a comma as the decimal separator, with two decimals for amounts and
        ' four for the exchange rate.
        grossTransferred.Text = "0,00"
        ExchangeRate.Text = "0,0000"
        AmountInCurrency.Text = "0,00"
        NetTransferred.Text = "0,00"
        Transfercharges.Text = "0,00"
        TransfersChargeValuta.Text = "0,00"

        Transfercharges.Text = "0,00"
        ' C_SedeCompetenza and Sede_Passaggio are not declared in this file, so this reset reaches
        ' state outside the fields listed above.
        C_SedeCompetenza = 0
        Sede_Passaggio = 0
        C_Valuta_1 = 0
        C_idgruppo2 = 0
        C_contobanca = 0
        C_idgruppo1 = 0
        C_ContoSpese = 0
        C_sede_1 = 0
        C_Contatto = 0
        ' The co-funder combo is emptied rather than set to "Seleziona", and the sede id box is
        ' cleared along with it.
        DataCombo4.Text = ""
        Idsede_1.Text = ""
    End Sub

End Class
