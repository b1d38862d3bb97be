' Lets the user delete rows from a temporary table whose name is held in NomeTabella, narrowed by
' optional filters that are each switched on by a checkbox. Command1_Click first asks for
' confirmation, then builds a DELETE statement in the shared sql variable. Each active filter adds
' a parenthesized condition, joined to the others with AND. The statement runs through
' EseguiSqlComm and Ridimensiona is called afterwards. S_RicMolteRghe builds a warning, in the
' client language, whose record count comes from rrcd2.RecordCount.
Partial Friend Class I_partita_doppiaAmantiXls
	Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
    ''' <summary>
    ''' Each checkbox enables one filter of the delete. Check1 is project, Check2 dates, Check3,
    ''' Check10 and Check4 are the three sede columns, Check5 contact, Check7 account, Check8
    ''' description, and Check9 amount.
    ''' </summary>
    Public WithEvents Check8 As CheckBox
    Public WithEvents Check1 As CheckBox
    Public WithEvents Check2 As CheckBox
    Public WithEvents Check3 As CheckBox
    Public WithEvents Check4 As CheckBox
    Public WithEvents Check7 As CheckBox
    Public WithEvents Check9 As CheckBox
    Public WithEvents Check5 As CheckBox
    Public WithEvents Check10 As CheckBox
#End Region

    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
        ' The prompt is set in five languages before S_Ask is shown.
        ITA = "Vuoi svuotare la tabella temporanea che è usata in questa maschera?" & vbCrLf & "Se decidi di farlo potrai ricercare i dati nelle maschere delle visualizzazioni" & vbCrLf & "o potrai ricaricarli applicando gli appositi filtri," & vbCrLf & "Sei sicuro?"
        ENG = "Wish you clear the temporary table??" & vbCrLf & "If you confirm, you'll find your data only from Viewes, " & vbCrLf & "or you need to recovery them. " & vbCrLf & "Are you sure?"
        ESP = "Deseo que se borra la tabla temporal ??" & vbCrLf & "Si confirma, encontrará sus datos sólo desde viewes, " & vbCrLf & "o si necesita la recuperación de ellos. " & vbCrLf & "Estás seguro?"
        POR = "Desejo-lhe limpar a tabela temporária ??" & vbCrLf & "Se confirmar, você vai encontrar os seus dados apenas de viewes, " & vbCrLf & "ou que você precisa para a recuperação deles. " & vbCrLf & "Você tem certeza?"
        FRA = "Je vous souhaite effacer la table temporaire ??" & vbCrLf & "Si vous confirmez, vous trouverez vos données uniquement à partir Viewes, " & vbCrLf & "ou vous avez besoin de la reprise eux. " & vbCrLf & "Etes-vous sûr?"
        ' Nothing is deleted unless the user answers Yes.
        If MsgBox(S_Ask, MsgBoxStyle.YesNo + MsgBoxStyle.Question) = MsgBoxResult.Yes Then
            ' If no filter ends up active, the statement stays "delete from <table>" and removes
            ' every row of the temporary table.
            sql = "delete from " & NomeTabella
            If Not IsNt(Check1.CheckState) Then
                If Not IsNt(C_ProgettoF) Then
                    ' Every filter block uses the same chaining. If "where" is not yet in the
                    ' text, it appends " where (" and jumps past " and (". Otherwise it appends "
                    ' and (". For example, project 5 plus sede competenza 2 gives "where (
                    ' IDprogettorendiconto= 5 ) and ( IDsedecompetenza= 2 )".
                    If InStr(1, LCase(sql), "where") Then
                    Else
                        sql = sql & vbCrLf & "  where ("
                        ' The jump skips the " and (" line, so the first condition opens right
                        ' after WHERE.
                        GoTo Progetto
                    End If
                    sql = sql & vbCrLf & " and ("
Progetto:
                    sql = sql & vbCrLf & " IDprogettorendiconto= " & C_ProgettoF
                    sql = sql & vbCrLf & ")"
                End If
            End If
            If Not IsNt(Check2.CheckState) Then
                ' Both dates give a BETWEEN range. Only a start date gives a strictly-greater
                ' test, and only an end date gives a strictly-less test. Both single-date tests
                ' use MaggioreStringaData.
                If Not IsNt(StartDate) And Not IsNt(EndDate) Then
                    If InStr(1, LCase(sql), "where") Then
                    Else
                        sql = sql & vbCrLf & "  where ("
                        GoTo data
                    End If
                    sql = sql & vbCrLf & " and ("
data:
                    sql = sql & vbCrLf & " datatransazione between  " & StringaData(CDate(StartDate.Text)) & " and " & StringaData(CDate(EndDate.Text))
                    sql = sql & vbCrLf & ")"
                ElseIf Not IsNt(StartDate) Then
                    If InStr(1, LCase(sql), "where") Then
                    Else
                        sql = sql & vbCrLf & "  where ("
                        GoTo data1
                    End If
                    sql = sql & vbCrLf & " and ("
data1:
                    sql = sql & vbCrLf & " datatransazione >  " & MaggioreStringaData(CDate(StartDate.Text))
                    sql = sql & vbCrLf & ")"
                ElseIf Not IsNt(EndDate) Then
                    If InStr(1, LCase(sql), "where") Then
                    Else
                        sql = sql & vbCrLf & "  where ("
                        GoTo data2
                    End If
                    sql = sql & vbCrLf & " and ("
data2:
                    sql = sql & vbCrLf & " datatransazione <  " & MaggioreStringaData(CDate(EndDate.Text))
                    sql = sql & vbCrLf & ")"
                End If
            End If
            If Not IsNt(Check3.CheckState) Then
                ' Check3, Check10 and Check4 all compare the same C_SedeAmmF value, each against a
                ' different column: IDsedecompetenza, IDsede and IDsedeamm.
                If Not IsNt(C_SedeAmmF) Then
                    If InStr(1, LCase(sql), "where") Then
                    Else
                        sql = sql & vbCrLf & "  where ("
                        GoTo SedeCompetenza
                    End If
                    sql = sql & vbCrLf & " and ("
SedeCompetenza:
                    sql = sql & vbCrLf & " IDsedecompetenza= " & C_SedeAmmF
                    sql = sql & vbCrLf & ")"
                End If
            End If
            If Not IsNt(Check10.CheckState) Then
                If Not IsNt(C_SedeAmmF) Then
                    If InStr(1, LCase(sql), "where") Then
                    Else
                        sql = sql & vbCrLf & "  where ("
                        GoTo SedeTras
                    End If
                    sql = sql & vbCrLf & " and ("
SedeTras:
                    sql = sql & vbCrLf & " IDsede= " & C_SedeAmmF
                    sql = sql & vbCrLf & ")"
                End If
            End If
            If Not IsNt(Check4.CheckState) Then
                If Not IsNt(C_SedeAmmF) Then
                    If InStr(1, LCase(sql), "where") Then
                    Else
                        sql = sql & vbCrLf & "  where ("
                        GoTo Sede
                    End If
                    sql = sql & vbCrLf & " and ("
Sede:
                    If Not IsNt(C_SedeAmmF) Then sql = sql & vbCrLf & " IDsedeamm= " & C_SedeAmmF
                    sql = sql & vbCrLf & ")"
                End If
            End If
            If Not IsNt(Check5.CheckState) Then
                If Not IsNt(C_ContattoF) Then
                    If InStr(1, LCase(sql), "where") Then
                    Else
                        sql = sql & vbCrLf & "  where ("
                        GoTo contatti
                    End If
                    sql = sql & vbCrLf & " and ("
contatti:
                    ' The closing parenthesis keeps this OR inside its own group. Without it, the
                    ' OR would split the AND chain and could widen the delete beyond the other
                    ' filters.
                    sql = sql & vbCrLf & " IdContattoCP= " & C_ContattoF & " OR "
                    sql = sql & vbCrLf & " IdContatto= " & C_ContattoF
                    sql = sql & vbCrLf & " )"
                End If
            End If
            If Not IsNt(Check7.CheckState) Then

                If Not IsNt(C_ContoF) Then
                    If InStr(1, LCase(sql), "where") Then
                    Else
                        sql = sql & vbCrLf & "  where ("
                        GoTo conto
                    End If
                    sql = sql & vbCrLf & " and ("
conto:
                    ' Matches rows where the chosen account is on either side, as IdContoCP or
                    ' IdConto. The group is parenthesized for the same reason as the contact
                    ' filter.
                    sql = sql & vbCrLf & " IdContoCP= " & C_ContoF & " OR "
                    sql = sql & vbCrLf & " IdConto= " & C_ContoF
                    sql = sql & vbCrLf & " )"
                End If
            End If
            If Not IsNt(Check8.CheckState) Then
                If Not IsNt(DescriptionF) Then
                    If InStr(1, LCase(sql), "where") Then
                    Else
                        sql = sql & vbCrLf & "  where ("
                        GoTo descrizione
                    End If
                    sql = sql & vbCrLf & " and ("
descrizione:
                    ' Single quotes in the search text are doubled so they stay inside the SQL
                    ' literal. The % wildcards match the text anywhere in description or ref_nr.
                    sql = sql & vbCrLf & " description like '%" & Replace(DescriptionF.Text, "'", "''") & "%' or ref_nr like '%" & Replace(DescriptionF.Text, "'", "''") & "%' or "
                    sql = sql & vbCrLf & " description like '%" & Replace(DescriptionF.Text, "'", "''") & "%' or ref_nr like '%" & Replace(DescriptionF.Text, "'", "''") & "%'  "
                    sql = sql & vbCrLf & ")"
                End If
            End If
            If Not IsNt(Check9.CheckState) Then
                If Not IsNt(ImportoF) Then
                    If InStr(1, LCase(sql), "where") Then
                    Else
                        sql = sql & vbCrLf & "  where ("
                        GoTo Importo
                    End If
                    sql = sql & vbCrLf & " and ("
Importo:
                    ' The amount is converted to an Integer in hundredths. For example, "12.34"
                    ' becomes 1234. A row is then deleted if any of the four amount columns, times
                    ' 100, equals 1234.
                    Dim Convertito As Integer = ImportoF.Text * 100
                    sql = sql & vbCrLf & " eurodepositi *100 = " & Convertito & " or "
                    sql = sql & vbCrLf & " europrelievi * 100=" & Convertito & " or "
                    sql = sql & vbCrLf & " importodepositi*100 = " & Convertito & " or "
                    sql = sql & vbCrLf & " importoprelievi *100 = " & Convertito & "  "
                    sql = sql & vbCrLf & ")"
                End If
            End If
            ' EseguiSqlComm runs before the On Error line, so that line does not cover it.
            EseguiSqlComm(sql)
            ' From here on, any error raised by Ridimensiona is ignored and the handler simply
            ' ends.
            On Error Resume Next
            Ridimensiona()
        End If
    End Sub

    Private Function S_RicMolteRghe() As String
        ' If reading rrcd2.RecordCount fails, the assignment is skipped and the function returns
        ' Nothing.
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                ' The count shown is RecordCount times 2.5, truncated by Int. For example, 7
                ' records gives 17.5, shown as 17.
                S_RicMolteRghe = "You are recovering more then " & Int((rrcd2.RecordCount * 25) / 10) & " records. Are you sure?"
                Exit Function
            Case "ES"
                S_RicMolteRghe = "Usted está recuperando más de " & Int((rrcd2.RecordCount * 25) / 10) & " líneas. Estás seguro?"
                Exit Function
            Case "PO"
                S_RicMolteRghe = "Você está recuperando mais então " & Int((rrcd2.RecordCount * 25) / 10) & " linhas. Você tem certeza?"
                Exit Function
            Case "FR"
                S_RicMolteRghe = "Vous récupérez plus de " & Int((rrcd2.RecordCount * 25) / 10) & " Records. Êtes-vous sûr?"
                Exit Function
            ' Any language code other than EN, ES, PO or FR, including an empty one, gets the
            ' Italian text.
            Case Else
                S_RicMolteRghe = "Stai ricaricando più di  " & Int((rrcd2.RecordCount * 25) / 10) & " righe. Sei sicuro?"
                Exit Function
        End Select
    End Function
End Class
