' Fills this form's combo boxes from SQL text assembled by string concatenation: an account list,
' the contacts that co-finance a chosen expense account, and the currencies that have movements on
' the transfers account. The methods share the buffers sql, TblInput and Stringa, which each one
' overwrites, and they read the current selections from C_ variables. Each loader passes its query
' to CaricaCB and then, if a stored id is set, selects the matching text through CaricaValore. The
' three currency loaders do nothing until a project, a site and a valid date are all present, and
' they call E_UpdateDataFattura before querying.
Partial Public Class TransfersProjToOng
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' WithEvents lets handlers elsewhere in the partial class attach to these controls' events
    ''' with Handles clauses.
    ''' </summary>
    Public WithEvents Frame4 As System.Windows.Forms.GroupBox
    Public WithEvents Numerotransazione_D As System.Windows.Forms.TextBox
    Public WithEvents Command4 As System.Windows.Forms.Button
    Public WithEvents Command1 As System.Windows.Forms.Button
    Public WithEvents Numerotransazione_S As System.Windows.Forms.TextBox
    Public WithEvents Numerotransazione_C As System.Windows.Forms.TextBox
    Public WithEvents Label26 As System.Windows.Forms.Label
    Public WithEvents ComboSede As System.Windows.Forms.ComboBox
    Public WithEvents DcProgetto As System.Windows.Forms.ComboBox
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents Label22 As System.Windows.Forms.Label
    Public WithEvents Label10 As System.Windows.Forms.Label
    Public WithEvents Label21 As System.Windows.Forms.Label
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents Label9 As System.Windows.Forms.Label

    ''' <summary>
    ''' Lists the contacts linked through BudgetsCoFinanziati to the expense account in
    ''' C_ContoSpese_C, then preselects the stored contact C_Contatto.
    ''' </summary>
    Private Sub Carica_CoFinanziatore()
        ' With no expense account there is nothing to filter on, so the combo keeps its previous
        ' contents.
        If (IsNothing.IsNt(C_ContoSpese_C)) Then
            Exit Sub
        End If
        sql = "SELECT  contatti.IdContatto as idcontatto, NomeSocietà as NomeSocietà From contatti"
        sql = sql & vbCrLf & " inner join BudgetsCoFinanziati on BudgetsCoFinanziati.idcontatto = contatti.idcontatto"
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & " BudgetsCoFinanziati.idconto =" & C_ContoSpese_C
        ' Grouping by contact collapses the duplicates that arise when one contact has several
        ' budget rows on the same account.
        sql = sql & vbCrLf & " group by  contatti.IdContatto, NomeSocietà "
        sql = sql & vbCrLf & " ORDER BY NomeSocietà"
        CaricaCB(DataCombo4, sql, "nomesocietà", "idcontatto")
        ' From here on, an error in the preselection lookup skips that statement instead of
        ' raising, leaving the combo text as it was.
        On Error Resume Next
        If Not IsNothing.IsNt(C_Contatto) Then
            DataCombo4.Text = CaricaValore("contatti", "nomesocietà", "idcontatto", C_Contatto)
            On Error Resume Next
        End If
    End Sub

    ''' <summary>
    ''' Loads DCBanca1 with the balance-sheet accounts plus up to four specific accounts, shown as
    ''' name followed by report code, then preselects C_contobanca.
    ''' </summary>
    Private Sub Carica_Conti()

        ' The filter drops accounts whose ContoReport ends in '.0' or '.00'.
        Stringa = " and not (ContoReport like '%.0')  and not (ContoReport like '%.00')"
        IdgruppoLeggiCash(CC_Cassaloco_C, CC_Bancaloco_C, 0, 0, 0, 0, 0)
        ' Stringa is assigned again after the call so that the filter appended below holds this
        ' value, whatever IdgruppoLeggiCash leaves in the shared variable.
        Stringa = " and not (ContoReport like '%.0')  and not (ContoReport like '%.00')"
        TblInput = "select "
        TblInput = TblInput & " conti.IdConto, "
        TblInput = TblInput & " NomeConto + ' ' +  contoreport as NomeConto,"
        TblInput = TblInput & " conti.IdProgetto,"
        TblInput = TblInput & " conti.IdGruppoCoge,"
        TblInput = TblInput & " conti.IDTipoConto, "
        TblInput = TblInput & " conti.idmastro,  "
        TblInput = TblInput & " gruppicoge.budgetitem, "
        TblInput = TblInput & " conti.idchiave "
        TblInput = TblInput & " from conti "
        TblInput = TblInput & " inner join  gruppicoge on conti.idgruppocoge=gruppicoge.idgruppo "
        TblInput = TblInput & " where "
        TblInput = TblInput & "( "
        ' The base condition keeps accounts with idmastro 3 whose idgruppi starts with 'C.IV';
        ' each OR clause below adds one single account id.
        TblInput = TblInput & " (conti.idmastro = 3 and conti.idgruppi like 'C.IV%')"
        'ongsconto acquisizione tramiteongnconto  quanto finanziato da un progetto ong
        If Not IsNothing.IsNt(F_ProgettiCreditiOng) Then
            TblInput = TblInput & " or conti.idconto = " & F_ProgettiCreditiOng()
        End If

        If Not IsNothing.IsNt(F_ProgettiDebiti_V_Ong) Then
            TblInput = TblInput & " or conti.idconto = " & F_ProgettiDebiti_V_Ong()
        End If
        If Not IsNothing.IsNt(F_IdContoTransitorio) Then
            TblInput = TblInput & " or conti.idconto = " & F_IdContoTransitorio
        End If
        If Not IsNothing.IsNt(F_IdContoTransitorioE) Then
            TblInput = TblInput & " or conti.idconto = " & F_IdContoTransitorioE
        End If
        ' Closes the parenthesis opened before the base condition, so that the AND filter in
        ' Stringa applies to every OR branch together.
        TblInput = TblInput & ") "
        TblInput = TblInput & Stringa

        TblInput = TblInput & " ORDER BY  NomeConto + ' ' +  contoreport "

        CaricaCB(DCBanca1, TblInput, "NomeConto", "idconto")
        On Error Resume Next
        If Not IsNothing.IsNt(C_contobanca) Then
            DCBanca1.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_contobanca)

        End If
    End Sub


    ''' <summary>
    ''' Fills DataCombo1 with the currencies used by movements on the transfers account for the
    ''' current project and site, dated before the chosen date.
    ''' </summary>
    Private Sub Visualizza()
        ' The guards run in order, and any empty value exits before E_UpdateDataFattura is called
        ' or the cursor is reset.
        If (IsNothing.IsNt(C_ProgettoRendiconto)) Then
            Exit Sub
        End If

        If (IsNothing.IsNt(C_SedeC)) Then
            Exit Sub
        End If

        If (IsNothing.IsNt(Iddate.Text)) Then
            Exit Sub
        End If
        If Not IsDate(Iddate.Text) Then Exit Sub
        E_UpdateDataFattura()

        TblInput = " SELECT "
        TblInput = TblInput & " V.Descrizione as Valuta,"
        TblInput = TblInput & " P.idValuta as ValutaCaricata"
        TblInput = TblInput & " FROM partitadoppia AS p  "
        TblInput = TblInput & " INNER JOIN Valute AS V ON P.idValuta = V.Id"
        TblInput = TblInput & " INNER JOIN elencosedi As E ON E.idsede = P.idsedecompetenza"
        TblInput = TblInput & " INNER JOIN elencosedi As F ON F.idsede = P.idsedeamm"
        TblInput = TblInput & " where "
        ' The comparison is strict, so movements dated on the chosen day itself are left out.
        TblInput = TblInput & " (P.datatransazione < " & MinoreStringaData(CDate(Iddate.Text)) & " )"
        TblInput = TblInput & " and P.idconto = " & F_ContoTransfers()
        If Not IsNothing.IsNt(C_SedeC) Then
            TblInput = TblInput & " and idsedecompetenza = " & C_SedeC
        End If
        ' The administrative-site filter is added only when UsaSedeAmm() is true and C_SedeAmm is
        ' set.
        If UsaSedeAmm() Then
            If Not IsNothing.IsNt(C_SedeAmm) Then
                TblInput = TblInput & vbCrLf & " and idsedeamm = " & C_SedeAmm

            End If

        End If
        TblInput = TblInput & " and P.IdProgettorendiconto=" & C_ProgettoRendiconto
        ' Currency 1001 is excluded here because the second branch of the UNION adds it
        ' unconditionally, so it appears in the list even when no movement uses it.
        TblInput = TblInput & " and  not P.idValuta = 1001"
        TblInput = TblInput & " GROUP BY  "
        TblInput = TblInput & " P.idValuta, "
        TblInput = TblInput & " V.Descrizione"
        TblInput = TblInput & " union  SELECT "
        TblInput = TblInput & " Descrizione,"
        TblInput = TblInput & " id"
        TblInput = TblInput & " from  Valute "
        TblInput = TblInput & " where id = 1001 "
        ' This ORDER BY applies to the whole UNION result.
        TblInput = TblInput & " ORDER BY "
        TblInput = TblInput & " V.Descrizione"
        ' A failure while loading the combo jumps to errore, where Resume Next continues at the
        ' statement after the one that failed.
        On Error GoTo errore
        CaricaCB(DataCombo1, TblInput, "Valuta", "ValutaCaricata")
        On Error Resume Next
        ' If C_ValutaSC is set, its description is shown as the selected text.
        If Not IsNothing.IsNt(C_ValutaSC) Then
            DataCombo1.Text = CaricaValore("valute", "descrizione", "id", C_ValutaSC)
        End If
        Me.Cursor = Cursors.Default
        Exit Sub
errore:
        Resume Next
    End Sub
    ''' <summary>
    ''' Builds and loads the same currency query as Visualizza, with the same guards and
    ''' preselection.
    ''' </summary>
    Private Sub VisualizzaFiltra()
        If (IsNothing.IsNt(C_ProgettoRendiconto)) Then
            Exit Sub
        End If
        If (IsNothing.IsNt(C_SedeC)) Then
            Exit Sub
        End If
        If (IsNothing.IsNt(Iddate.Text)) Then
            Exit Sub
        End If
        If Not IsDate(Iddate.Text) Then Exit Sub
        E_UpdateDataFattura()
        TblInput = " SELECT "
        TblInput = TblInput & " V.Descrizione as Valuta,"
        TblInput = TblInput & " P.idValuta as ValutaCaricata"
        TblInput = TblInput & " FROM partitadoppia AS p  "
        TblInput = TblInput & " INNER JOIN Valute AS V ON P.idValuta = V.Id"
        TblInput = TblInput & " INNER JOIN elencosedi As E ON E.idsede = P.idsedecompetenza"
        TblInput = TblInput & " INNER JOIN elencosedi As F ON F.idsede = P.idsedeamm"
        TblInput = TblInput & " where "
        TblInput = TblInput & " (P.datatransazione < " & MinoreStringaData(CDate(Iddate.Text)) & " )"
        TblInput = TblInput & " and P.idconto = " & F_ContoTransfers()
        If Not IsNothing.IsNt(C_SedeC) Then
            TblInput = TblInput & " and idsedecompetenza = " & C_SedeC
        End If
        If UsaSedeAmm() Then
            If Not IsNothing.IsNt(C_SedeAmm) Then
                TblInput = TblInput & vbCrLf & " and idsedeamm = " & C_SedeAmm

            End If

        End If

        TblInput = TblInput & " and P.IdProgettorendiconto=" & C_ProgettoRendiconto
        TblInput = TblInput & " and  not P.idValuta = 1001"
        TblInput = TblInput & " GROUP BY  "
        TblInput = TblInput & " P.idValuta, "
        TblInput = TblInput & " V.Descrizione"
        TblInput = TblInput & " union  SELECT "
        TblInput = TblInput & " Descrizione,"
        TblInput = TblInput & " id"
        TblInput = TblInput & " from  Valute "
        TblInput = TblInput & " where id = 1001"
        TblInput = TblInput & " ORDER BY "
        TblInput = TblInput & " V.Descrizione"
        ' The error handling matches Visualizza: a failed load resumes at the next statement, and
        ' the rest of the method runs under Resume Next.
        On Error GoTo errore
        CaricaCB(DataCombo1, TblInput, "Valuta", "ValutaCaricata")
        On Error Resume Next
        If Not IsNothing.IsNt(C_ValutaSC) Then
            DataCombo1.Text = CaricaValore("valute", "descrizione", "id", C_ValutaSC)
        End If
        Me.Cursor = Cursors.Default
        Exit Sub
errore:
        Resume Next
    End Sub

    ''' <summary>
    ''' Also repeats the Visualizza query unchanged; the administrative-site filter still depends on
    ''' UsaSedeAmm() and C_SedeAmm, as in the other two versions.
    ''' </summary>
    Private Sub VisualizzaFiltraAmm()

        If (IsNothing.IsNt(C_ProgettoRendiconto)) Then
            Exit Sub
        End If
        If (IsNothing.IsNt(C_SedeC)) Then
            Exit Sub
        End If
        If (IsNothing.IsNt(Iddate.Text)) Then
            Exit Sub
        End If
        If Not IsDate(Iddate.Text) Then Exit Sub
        E_UpdateDataFattura()


        TblInput = " SELECT "
        TblInput = TblInput & " V.Descrizione as Valuta,"
        TblInput = TblInput & " P.idValuta as ValutaCaricata"
        TblInput = TblInput & " FROM partitadoppia AS p  "
        TblInput = TblInput & " INNER JOIN Valute AS V ON P.idValuta = V.Id"
        TblInput = TblInput & " INNER JOIN elencosedi As E ON E.idsede = P.idsedecompetenza"
        TblInput = TblInput & " INNER JOIN elencosedi As F ON F.idsede = P.idsedeamm"
        TblInput = TblInput & " where "
        TblInput = TblInput & " (P.datatransazione < " & MinoreStringaData(CDate(Iddate.Text)) & " )"
        TblInput = TblInput & " and P.idconto = " & F_ContoTransfers()

        If Not IsNothing.IsNt(C_SedeC) Then
            TblInput = TblInput & " and idsedecompetenza = " & C_SedeC
        End If
        ' When UsaSedeAmm() is false, movements from every administrative site are counted.
        If UsaSedeAmm() Then
            If Not IsNothing.IsNt(C_SedeAmm) Then
                TblInput = TblInput & vbCrLf & " and idsedeamm = " & C_SedeAmm

            End If

        End If
        TblInput = TblInput & " and P.IdProgettorendiconto=" & C_ProgettoRendiconto
        TblInput = TblInput & " and  not P.idValuta = 1001"
        TblInput = TblInput & " GROUP BY  "
        TblInput = TblInput & " P.idValuta, "
        TblInput = TblInput & " V.Descrizione"
        TblInput = TblInput & " union  SELECT "
        TblInput = TblInput & " Descrizione,"
        TblInput = TblInput & " id"
        TblInput = TblInput & " from  Valute "
        TblInput = TblInput & " where id = 1001"
        TblInput = TblInput & " ORDER BY "
        TblInput = TblInput & " V.Descrizione"

        On Error GoTo errore

        CaricaCB(DataCombo1, TblInput, "Valuta", "ValutaCaricata")

        On Error Resume Next
        If Not IsNothing.IsNt(C_ValutaSC) Then
            DataCombo1.Text = CaricaValore("valute", "descrizione", "id", C_ValutaSC)
        End If

        Me.Cursor = Cursors.Default
        Exit Sub
errore:
        Resume Next
    End Sub

    ''' <summary>
    ''' Sets only the displayed currency text from C_ValutaSC, without reloading the list or
    ''' checking whether C_ValutaSC is empty.
    ''' </summary>
    Private Sub Visualizza_G()
        Me.Cursor = Cursors.Default

        DataCombo1.Text = CaricaValore("valute", "descrizione", "id", C_ValutaSC)

        Me.Cursor = Cursors.Default
    End Sub

End Class
