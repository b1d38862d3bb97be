' A form that closes balances for contacts flagged in the work table NomeTabella. Command2_Click
' first checks the description, the date and the registration date. It then walks the rows where
' spunta = 1, ordered by idcontatto. For each row it works out the target project, currency,
' competence branch and admin branch. When a row's keys differ from these targets, it stores the
' row's net amounts in the form's fields and calls ChiudiSaldiEuro with the targets. At the end it
' resets Sede_Passaggio and refreshes the form through Prepara_inserimento, CalcolaTotali and
' Ridimensiona. TraduciFormChiusuraDebitoriCAuto sets the captions and the default description for
' the client's language.
Partial Friend Class ChiusuraDebitoriCAuto
    Inherits System.Windows.Forms.Form

#Region "Dichiarazioni"
    ''' <summary>
    ''' Name of the work table queried in Command2_Click; it is joined directly into the SELECT
    ''' text, so it must hold a valid table name before saving.
    ''' </summary>
    Dim NomeTabella As String
    ''' <summary>
    ''' Target competence branch for the current row; C_Amm is always set equal to it.
    ''' </summary>
    Dim C_Comp As Double
    Dim C_Valuta As Double
    Dim C_Progetto As Double
    Dim C_Amm As Double
    ''' <summary>
    ''' PassiBarra is the bar step per record (ProgressBar1.Maximum / RecordCount), and
    ''' PosizioneBarra accumulates those steps; with Maximum 100 and 8 rows each step is 12.5.
    ''' </summary>
    Dim PassiBarra As Double, PosizioneBarra As Decimal
    Dim Euro As Double
    ''' <summary>
    ''' importo, Euro and DValuta hold the current row's net amounts and are refreshed just before
    ''' each ChiudiSaldiEuro call.
    ''' </summary>
    Dim importo As Double
    Dim DValuta As Double
    ''' <summary>
    ''' Each save run sets SalvaSC to True and SalvaSA to False before the loop starts.
    ''' </summary>
    Dim SalvaSA As Boolean
    Dim SalvaSC As Boolean

    ''' <summary>
    ''' Reset to 0 at the start of the loop, and shown with Fine in the closing message.
    ''' </summary>
    Dim Inizio As Integer
    Dim Fine As Integer

#End Region

    Public WithEvents Data As System.Windows.Forms.TextBox
    Public WithEvents DataReg As System.Windows.Forms.TextBox
    Public WithEvents Descrizione As System.Windows.Forms.TextBox
    Public WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Public WithEvents DataGrid1 As System.Windows.Forms.DataGridView
    Public WithEvents Label11 As System.Windows.Forms.Label
    Public WithEvents Label6 As System.Windows.Forms.Label
    Public WithEvents Label10 As System.Windows.Forms.Label
    Public WithEvents Label9 As System.Windows.Forms.Label
    Public WithEvents Label7 As System.Windows.Forms.Label
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents Label4 As System.Windows.Forms.Label
    Public WithEvents Label5 As System.Windows.Forms.Label
    Public WithEvents Label18 As System.Windows.Forms.Label
    Public WithEvents Label21 As System.Windows.Forms.Label

    'SCRIVO DATI SU DB
    Private Sub Command2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Command2.Click

        ' Checks run in order: description, then date, then registration date; the first one that
        ' fails sets Errore, moves focus to the field and stops the save.
        If IsNothing.IsNt(Descrizione.Text) = True Then
            Errore = True
            Descrizione.Focus()
            Exit Sub
        End If

        If IsNothing.IsNt(Data.Text) = True Or IsDate(Data.Text) = False Then
            Errore = True
            MsgBox(S_WrongDate)
            Data.Focus()
            Exit Sub
        End If


        If IsNothing.IsNt(DataReg.Text) = True Or IsDate(DataReg.Text) = False Then
            Errore = True
            MsgBox(S_WrongDate)
            DataReg.Focus()
            Exit Sub
        End If


        If IsNothing.IsNt(Data.Text) = True Or IsDate(Data.Text) = False Then
            Errore = True
            MsgBox(S_WrongDate)
            Data.Focus()
            Exit Sub
        End If


        If IsNothing.IsNt(DataReg.Text) = True Or IsDate(DataReg.Text) = False Then
            Errore = True
            MsgBox(S_WrongDate)
            DataReg.Focus()
            Exit Sub
        End If


        ' From here on, runtime errors do not stop the sub; the loop reads Err.Number to decide,
        ' row by row, whether to post and delete.
        On Error Resume Next

        ' The registration date is passed as both bounds, together with the same project constant
        ' that the loop treats specially; a False result aborts before anything is read.
        If ControllaDate(CDate(DataReg.Text), CDate(DataReg.Text), 10000001, Identificasede.Id_SedeGlobale) = False Then
            MsgBox(S_WrongDate)
            DataReg.Focus()
            Exit Sub
        End If

        If IsNothing.IsNt(DataGrid1.Rows.Count) = True Then
            Exit Sub
        End If

        On Error Resume Next

        DataGrid1.Rows(0).Selected = True

        SalvaSC = True
        SalvaSA = False

        ProgressBar1.Visible = True

        ' Only flagged rows are processed. The keyset, pessimistic-lock cursor lets the loop
        ' delete each current row in place.
        sql = "select * from " & NomeTabella & " where spunta = 1 order by idcontatto"

        rrcd0.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)


        ' With no flagged rows, nothing is posted and the entry fields are simply reset.
        If rrcd0.EOF = True Then

            Close_rrcd()
            Prepara_inserimento()
        Else

            ' The cursor goes to the end before RecordCount is read and then back with MoveFirst;
            ' 5 rows with Maximum 100 give a step of 20.
            rrcd0.MoveLast()
            Inizio = 0
            PassiBarra = ProgressBar1.Maximum / rrcd0.RecordCount
            PosizioneBarra = 0

            rrcd0.MoveFirst()
            Tbloutput1 = "select * from partitadoppia where idtransazione =0"
            rrcd4.Open(Tbloutput1, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            While rrcd0.EOF = False
                ' The error state is cleared for each row, so a failure on one row does not block
                ' posting or deleting the next.
                Err.Clear()

                ' The currency target is fixed. For project 10000001 the row's own competence
                ' branch is kept; any other project takes its branch from Funzioni.Sede_progetto.
                C_Valuta = 1001
                C_Progetto = rrcd0.Fields("idProgettorendiconto").Value
                If C_Progetto = 10000001 Then
                    C_Comp = rrcd0.Fields("idsedecompetenza").Value
                    C_Amm = C_Comp
                Else
                    C_Comp = Funzioni.Sede_progetto(C_Progetto)
                    C_Amm = C_Comp
                End If

                ' A row that already has every target value skips the balance step and goes
                ' straight to ProssimoReg.
                If rrcd0.Fields("idprogettorendiconto").Value = C_Progetto Then
                    If rrcd0.Fields("IdValuta").Value = C_Valuta Then
                        If rrcd0.Fields("IdSedeCompetenza").Value = C_Comp Then
                            If rrcd0.Fields("IdSedeAmm").Value = C_Amm Then

                                GoTo ProssimoReg
                            End If
                        End If
                    End If
                End If


                ' Net balances are withdrawals minus deposits; prelievi 500 and depositi 200 give
                ' importo 300, and a negative result means deposits were larger.
                importo = rrcd0.Fields("importoprelievi").Value - rrcd0.Fields("importodepositi").Value
                Euro = rrcd0.Fields("europrelievi").Value - rrcd0.Fields("eurodepositi").Value
                DValuta = rrcd0.Fields("AValuta").Value - rrcd0.Fields("DValuta").Value

                ' Posting happens only if reading the fields raised nothing, for example a null
                ' amount that cannot be stored in a Double.
                If Err.Number = 0 Then ChiudiSaldiEuro(C_Progetto, C_Comp, C_Amm, C_Valuta)


ProssimoReg:

                ' The bar wraps to 0 instead of passing Maximum: with a step of 40 and Maximum 100
                ' the values run 40, 80, then 0.
                If PosizioneBarra + PassiBarra < ProgressBar1.Maximum Then
                    PosizioneBarra = PosizioneBarra + PassiBarra
                Else
                    PosizioneBarra = 0
                End If

                ' CInt rounds the fractional position to the nearest whole value the bar accepts.
                ProgressBar1.Value = CInt(PosizioneBarra)


                ' Every flagged row that raised no error is deleted once it has been visited,
                ' including rows skipped by the jump to ProssimoReg, so a second run does not
                ' handle it again.
                If Err.Number = 0 Then rrcd0.Delete(ADODB.AffectEnum.adAffectCurrent)
                rrcd0.MoveNext()


            End While

            Close_rrcd()

            MsgBox(S_InfoRegTra & Inizio & S_InfoAnd & Fine)

            ' Sede_Passaggio is cleared once the whole batch has been handled.
            Sede_Passaggio = 0

            ProgressBar1.Visible = False
            ' Reloads the entry state, recomputes the totals and lays the form out again after the
            ' flagged rows are gone.
            Prepara_inserimento()
            CalcolaTotali()
            Ridimensiona()

        End If

    End Sub

    ''' <summary>
    ''' Selects captions by Id_LinguaClient (EN, ES, PO, FR, otherwise Italian) and also overwrites
    ''' Descrizione with a default text, so the description check in Command2_Click passes unless
    ''' the user clears it.
    ''' </summary>
    Private Sub TraduciFormChiusuraDebitoriCAuto()
        On Error Resume Next

        Select Case Id_LinguaClient
            Case "EN"
                Descrizione.Text = "Diversion to NGO"
                Label1.Text = "Record Date"
                Label10.Text = "Project"
                Label11.Text = "Branch"
                Label18.Text = "Exclude NGO Quote"
                Label2.Text = "Description"
                Label21.Text = "Divert Balances to HQ"
                Label3.Text = "NGO Balance"
                Label4.Text = "Balance projects"
                Label5.Text = "Deb/Creditor"
                Label6.Text = "Use P and L C/Account"
                Label7.Text = "Date"
                Label9.Text = "Last Rcd. Number"
            Case "ES"
                Descrizione.Text = "Desvio para ONG"
                Label1.Text = "Fecha de Registro"
                Label10.Text = "Proyecto"
                Label11.Text = "Rama"
                Label18.Text = "Excluir ONG Cita"
                Label2.Text = "Descripción"
                Label21.Text = "Cierre de cuentas del Balance General"
                Label3.Text = "Balance ONG"
                Label4.Text = "Balance Proyectos"
                Label5.Text = "Deu/Acreedore"
                Label6.Text = "Utilice C/transitoria Económico"
                Label7.Text = "Fecha"
                Label9.Text = "Último Número de inscripción."
            Case "PO"
                Descrizione.Text = "Desvío a ONG"
                Label1.Text = "Data de Entrada"
                Label10.Text = "Projeto"
                Label11.Text = "Filial"
                Label18.Text = "Excluir ONGs"
                Label2.Text = "Descrição"
                Label21.Text = "Fechando contas de ativos ONGs"
                Label3.Text = "ONGs Balanza"
                Label4.Text = "Saldo projetos"
                Label5.Text = "Cre/Devedores"
                Label6.Text = "Use C/transitória Economic"
                Label7.Text = "Data"
                Label9.Text = "Último Número Reg."
            Case "FR"
                Descrizione.Text = "Détournement vers ONG"
                Label1.Text = "Date d'inscription"
                Label10.Text = "Projet"
                Label11.Text = "Branche"
                Label18.Text = "Exclure les ONG"
                Label2.Text = "Description"
                Label21.Text = "La Clôture des comptes des ONG"
                Label3.Text = "Solde ONG"
                Label4.Text = "Solde Projets"
                Label5.Text = "Déb/Créancier"
                Label6.Text = "Utilisez C/transitoire économique"
                Label7.Text = "Date"
                Label9.Text = "Dernière Nombre Reg."

            Case Else
                Descrizione.Text = "G/Conto a Ong"
                Label1.Text = "Data Registrazione"
                Label10.Text = "Progetto"
                Label11.Text = "Sede"
                Label18.Text = "Escludi ONG"
                Label2.Text = "Descrizione"
                Label21.Text = "Chiusura Conti Patrimoniali a ONG"
                Label3.Text = "Saldo Ong"
                Label4.Text = "Saldo progetti"
                Label5.Text = "Contatto"
                Label6.Text = "Usa C/transitorio Economico"
                Label7.Text = "Data"
                Label9.Text = "Ultimo Numero Reg."
        End Select

    End Sub

End Class
