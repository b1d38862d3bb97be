' Builds SQL queries for the lookup lists of a filter form and loads each list through CaricaCB,
' passing the column names to show and to use as key. CaricaPConti fills DataConti with group
' accounts, CaricaIdFornitori fills DataContatti with contacts and then sets its text from
' C_Fornitore or C_Badge, and CaricaBItem picks one of four account queries from the checked radio
' button and then calls VisualizzaFiltri. All three write the shared sql variable, which is not
' declared locally, so each builds it in full before its CaricaCB call.
Partial Class MovimentiFiltri_PdExtra
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Controls are declared WithEvents so that handlers with Handles clauses can bind to their
    ''' events.
    ''' </summary>
    Public WithEvents Button2 As System.Windows.Forms.Button
    Public WithEvents Label46 As System.Windows.Forms.Label
    Public WithEvents ComboBox1 As System.Windows.Forms.ComboBox
    Public WithEvents Label13 As System.Windows.Forms.Label
    Public WithEvents CheckBox4 As System.Windows.Forms.CheckBox
    Public WithEvents Button1 As System.Windows.Forms.Button
    Public WithEvents Button9 As System.Windows.Forms.Button
    Public WithEvents Label52 As System.Windows.Forms.Label
    Public WithEvents CheckBox10 As System.Windows.Forms.CheckBox
    Public WithEvents Label50 As System.Windows.Forms.Label
    Public WithEvents CheckBox8 As System.Windows.Forms.CheckBox
    Public WithEvents Label49 As System.Windows.Forms.Label
    Public WithEvents CheckBox7 As System.Windows.Forms.CheckBox
    Public WithEvents Label48 As System.Windows.Forms.Label
    Public WithEvents CheckBox6 As System.Windows.Forms.CheckBox
    Public WithEvents Label47 As System.Windows.Forms.Label
    Public WithEvents CheckBox5 As System.Windows.Forms.CheckBox
    Public WithEvents CheckBox9 As System.Windows.Forms.CheckBox
    Public WithEvents Label51 As System.Windows.Forms.Label
    Public WithEvents Label53 As System.Windows.Forms.Label
    Public WithEvents Conto As System.Windows.Forms.TextBox
    Public WithEvents SaldoFinale As System.Windows.Forms.TextBox
    Public WithEvents DataFine1 As System.Windows.Forms.TextBox
    Public WithEvents DataInizio1 As System.Windows.Forms.TextBox
    Public WithEvents Command24 As System.Windows.Forms.Button
    Public WithEvents Label57 As System.Windows.Forms.Label
    Public WithEvents Label59 As System.Windows.Forms.Label
    Public WithEvents Label60 As System.Windows.Forms.Label
    Public WithEvents ValutaEc As System.Windows.Forms.TextBox
    Public WithEvents Label54 As System.Windows.Forms.Label
    Public WithEvents SedeEc As System.Windows.Forms.TextBox
    Public WithEvents Label55 As System.Windows.Forms.Label
    Public WithEvents CheckBox11 As System.Windows.Forms.CheckBox
    Public WithEvents Button3 As System.Windows.Forms.Button
    Public WithEvents PrintDgBotton As System.Windows.Forms.Button


    Private Sub CaricaPConti()
        ' Any error raised below, including one from CaricaCB, is skipped and execution goes on
        ' with the next statement.
        On Error Resume Next
        ' RadioButton3 only changes the label order, Dettagli first or budgetitem first, and the
        ' ORDER BY repeats the same expression so the list is sorted by the text the user sees.
        Select Case RadioButton3.Checked
            Case True
                ' Only groups whose number1 is not zero are listed.
                sql = "Select idgruppo, Dettagli +'  '+ budgetitem as nomeconto from gruppicoge where not number1 =0  order by Dettagli +'  '+ budgetitem "
            Case Else
                sql = "Select idgruppo, budgetitem +'  '+ Dettagli as nomeconto from gruppicoge where not number1 =0  order by budgetitem +'  '+ Dettagli "

        End Select

        CaricaCB(Me.DataConti, sql, "NomeConto", "IDGruppo")

    End Sub

    Private Sub CaricaIdFornitori()
        'Carica il combo con l'elenco dei Fornitori


        sql = "SELECT  "
        sql += vbNewLine & " C.IdContatto, "
        ' With + concatenation, a null Badge makes the whole expression null, so the CASE falls
        ' back to the company name alone; a contact named Alfa with no badge shows as "Alfa", and
        ' one with badge 12 shows as "Alfa 12".
        sql += vbNewLine & " case when NomeSocietà + ' ' + C.Badge is null THEN NomeSocietà else NomeSocietà  + ' ' + C.Badge end As nomesocietà "
        sql += vbNewLine & " From contatti C "
        ' The filter on IdTipoAnagrafica is added only when C_tipo is set; otherwise every contact
        ' is listed.
        If Not IsNt(C_tipo) Then
            sql += vbNewLine & " where IdTipoAnagrafica =  " & C_tipo
        End If
        sql += vbNewLine & " ORDER BY NomeSocietà "


        CaricaCB(Me.DataContatti, sql, "nomesocietà", "IdContatto")


        ' Shows the name of the contact whose id is C_Fornitore.
        DataContatti.Text = CaricaValore("contatti", "nomesocietà", "idcontatto", C_Fornitore)

        ' When a badge is known but no supplier is set, the text is replaced by a name looked up
        ' by badge through CaricaLikeValore.
        If IsNt(C_Badge) = False And IsNt(C_Fornitore) Then
            DataContatti.Text = CaricaLikeValore("contatti", "nomesocietà", "badge", C_Badge)
        End If

        ' RPtestfornitore on rapuBadge is cleared once the list and text are loaded.
        rapuBadge.RPtestfornitore = ""


    End Sub

    Private Sub CaricaBItem()


        ' RadioButton2 lists the accounts of project 10000001 plus, when C_Progetto is set, those
        ' of that project, labelled name first.
        If RadioButton2.Checked Then

            sql = "SELECT  "
            sql += vbNewLine & " Idconto, "
            sql += vbNewLine & " NomeConto + ' ' + ContoReport as NomeConto "
            sql += vbNewLine & " From conti "
            sql += vbNewLine & " where "
            sql += vbNewLine & " ("
            sql += vbNewLine & " (idprogetto = 10000001) "
            If Not IsNt(C_Progetto) Then
                sql += vbNewLine & " or "
                sql += vbNewLine & " (idprogetto =  " & C_Progetto & ") "
            End If
            sql += vbNewLine & " )"
            ' Accounts whose ContoReport ends in ".0" are left out, so "4.0" is dropped while
            ' "4.1" is kept.
            sql += vbNewLine & " and not (contoreport like '%.0')"
            sql += vbNewLine & " ORDER BY NomeConto + ' ' + ContoReport"

        ElseIf RadioButton0.Checked Then

            'se e' selezionato il progetto lista tutte le budget item del progetto
            'altrimenti solo quelle basiche
            sql = "SELECT  "
            sql += vbNewLine & " Idconto, "
            sql += vbNewLine & " ContoReport + ' ' + NomeConto as NomeConto "
            sql += vbNewLine & " From conti "

            sql += vbNewLine & " where ("
            sql += vbNewLine & " idprogetto =  "
            ' RadioButton0 lists one project only, C_Progetto, or 10000001 when C_Progetto is
            ' unset or already 10000001, labelled ContoReport first.
            If IsNt(C_Progetto) = True Or C_Progetto = 10000001 Then
                sql += vbNewLine & " 10000001"
            Else
                ' Appended without a line break, so the id follows "idprogetto =" directly.
                sql += "" & C_Progetto
            End If
            sql += vbNewLine & " )"
            sql += vbNewLine & " and not (contoreport like '%.0')"

            sql += vbNewLine & " ORDER BY ContoReport + ' ' + NomeConto"


        ElseIf RadioButton1.Checked Then

            'se e' selezionato il progetto lista tutte le budget item del progetto
            sql = "SELECT  "
            sql += vbNewLine & " Idconto, "
            sql += vbNewLine & " NomeConto + ' ' + ContoReport as NomeConto "
            sql += vbNewLine & " From conti "

            sql += vbNewLine & " where ("
            sql += vbNewLine & " idprogetto =  "
            ' Same project choice as RadioButton0, but the label puts NomeConto first.
            If IsNt(C_Progetto) = True Or C_Progetto = 10000001 Then
                sql += vbNewLine & " 10000001"
            Else
                sql += "" & C_Progetto
            End If
            sql += vbNewLine & " )"
            sql += vbNewLine & " and not (contoreport like '%.0')"

            sql += vbNewLine & " ORDER BY NomeConto + ' ' + ContoReport"
        Else

            'se e' selezionato il progetto lista tutte le budget item del progetto
            sql = "SELECT  "
            ' Used when none of RadioButton0, RadioButton1 or RadioButton2 is checked; it starts
            ' from project 10000001 and adds a second project condition.
            sql += vbNewLine & " Idconto, "
            sql += vbNewLine & " NomeConto + ' ' + ContoReport as NomeConto "
            sql += vbNewLine & " From conti "
            sql += vbNewLine & " where"
            sql += vbNewLine & "  ("
            sql += vbNewLine & " (idprogetto = 10000001) "
            If Not IsNt(C_Progetto) Or C_Progetto = 10000001 Then
                sql += vbNewLine & " or "
                sql += vbNewLine & " (idprogetto =  " & C_Progetto & ") "
            End If
            sql += vbNewLine & " )"
            sql += vbNewLine & " and not (contoreport like '%.0')"
            sql += vbNewLine & " ORDER BY NomeConto + ' ' + ContoReport"

        End If

        ' The query built by the checked branch is loaded into DataBItem, with NomeConto as text
        ' and Idconto as key.
        CaricaCB(Me.DataBItem, sql, "NomeConto", "Idconto")

        ' VisualizzaFiltri runs only after DataBItem has been reloaded.
        VisualizzaFiltri()
    End Sub

End Class
