' Loads a project and keeps its derived rows in step. Carica_Progetto reads the project joined to
' its seat and creates a ProgettiArchivio row from the project and its funder when none exists. It
' then totals the project's budget table and writes the current amount, the NGO share and an
' exchange rate to ProgettiArchivio and BudgetRiepilogo. Azzera clears the form's controls and the
' class's id fields back to defaults and reloads combo texts for those ids. Both work through
' class-level state: the connection cn, the recordsets rrcd1, rrcd2 and rrcd25, the query strings
' and Id_Progetto, which must be set before Carica_Progetto runs.
Imports ADODB

Partial Friend Class Project
    Inherits System.Windows.Forms.Form

    Public WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    Public WithEvents Label10 As System.Windows.Forms.Label
    Public WithEvents DataGrid3 As DataGridView
    Public WithEvents CheckBox2 As System.Windows.Forms.CheckBox
    Public WithEvents Label16 As System.Windows.Forms.Label
    Public WithEvents CheckBox3 As System.Windows.Forms.CheckBox
    Public WithEvents Label28 As System.Windows.Forms.Label
    Public WithEvents CheckBox4 As System.Windows.Forms.CheckBox
    Public WithEvents Label35 As System.Windows.Forms.Label
    Public WithEvents DcQuale As System.Windows.Forms.ComboBox
    Public WithEvents Label57 As System.Windows.Forms.Label

    ''' <summary>
    ''' Ids held for the current project's funder, previous seat and state; Azzera sets each back to
    ''' 0.
    ''' </summary>
    Dim C_finanziatore As Double
    Dim C_sede_old As Double
    Dim C_Stato As Double

    ''' <summary>
    ''' Id of the main project linked to this one, and the description before editing; Azzera resets
    ''' them to 0 and an empty string.
    ''' </summary>
    Dim C_ProgettoPrincipale As Double
    Dim Description_old As String

    ''' <summary>
    ''' Opens every recordset with keyset cursors and pessimistic locking, so rows stay locked for
    ''' update while open. When the project id finds no row, it only closes the recordsets and
    ''' returns.
    ''' </summary>
    Private Sub Carica_Progetto()

        ' The left join keeps the project row even when its seat has no match in elencosedi, and
        ' adds that seat's idstato.
        TblInput = "Select *, elencosedi.idstato  from Progetti left join elencosedi on progetti.idsede = elencosedi.idsede where id =" & Id_Progetto

        rrcd25.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        If rrcd25.EOF Then
            Close_rrcd()
        Else

            rrcd25.MoveFirst()

            ' rrcd1 is opened to test whether an archive row exists; only an empty result leads to
            ' a new row below, so an existing archive row is not overwritten here.
            TblOutput = "select * from ProgettiArchivio where idprogetto =" & Id_Progetto
            rrcd1.Open(TblOutput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

            While rrcd25.EOF = False
                If rrcd1.EOF Then
                    ' The funder row supplies the subsector and financing line, which the project
                    ' row does not hold.
                    tblinput1 = "select * from Finanziatore where idfinanziatore = " & rrcd25.Fields("IdFinanziatore").Value
                    rrcd2.Open(tblinput1, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

                    rrcd1.AddNew()

                    rrcd1.Fields("IdFinanziatore").Value = rrcd25.Fields("IdFinanziatore").Value

                    ' The state id is copied from the joined project row only while the new
                    ' archive row has none.
                    If IsNt(rrcd1.Fields("IdStato").Value) Then
                        rrcd1.Fields("IdStato").Value = rrcd25.Fields("IdStato").Value
                    End If

                    rrcd1.Fields("Type").Value = rrcd25.Fields("Type").Value

                    rrcd1.Fields("idprogetto").Value = Id_Progetto
                    rrcd1.Fields("number").Value = rrcd25.Fields("number").Value

                    rrcd1.Fields("iddatestart").Value = rrcd25.Fields("iddatestart").Value

                    rrcd1.Fields("iddateend").Value = rrcd25.Fields("iddateend").Value

                    rrcd1.Fields("ProjectLocation").Value = rrcd25.Fields("ProjectLocation").Value

                    ' The archive stores the project's kindofproject under TipoProgetto and,
                    ' further down, its titolobreve under Description.
                    rrcd1.Fields("TipoProgetto").Value = rrcd25.Fields("kindofproject").Value

                    rrcd1.Fields("idsede").Value = rrcd25.Fields("idsede").Value

                    If Not IsNt(rrcd2.Fields("idsottosettore").Value) Then
                        rrcd1.Fields("idsottosettore").Value = rrcd2.Fields("idsottosettore").Value
                    End If

                    If Not IsNt(rrcd2.Fields("LineaFinanziaria").Value) Then
                        rrcd1.Fields("LineaFinanziaria").Value = rrcd2.Fields("LineaFinanziaria").Value
                    End If

                    rrcd1.Fields("Description").Value = rrcd25.Fields("titolobreve").Value

                    rrcd1.Update()
                    rrcd2.Close()
                End If

                rrcd1.Close()
                rrcd25.MoveNext()
            End While

            rrcd25.Close()

            ' Reports are loaded after the project recordset is closed and before the shared
            ' recordsets are closed.
            Carica_reports()
            Close_rrcd()

            ' When VerificaBudget returns False, the budget totals are skipped and control goes
            ' straight to the final cleanup.
            If Not VerificaBudget(Id_Progetto) Then GoTo ExitLoadProject

            Dim TabBudget As String
            Dim BudgetVariabile As Decimal

            ' F_TabBudget yields the budget table for this project, which becomes the FROM target
            ' of the sum query.
            TabBudget = (F_TabBudget(Id_Progetto))
            TblInput = "Select "
            TblInput &= " sum(budgetProposal) as budgetProposal,"
            TblInput &= " sum(budgetapproved) as budgetapproved,"
            TblInput &= " sum(budgetrevised1) as budgetrevised1,"
            TblInput &= " sum(budgetrevised2) as budgetrevised2,"
            TblInput &= " sum(budgetrevised3) as budgetrevised3,"
            TblInput &= " sum(budgetrevised4) as budgetrevised4,"
            TblInput &= " sum(budgetrevised5) as budgetrevised5"
            TblInput &= " from "
            TblInput &= TabBudget

            rrcd1.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            BudgetVariabile = 0

            If rrcd1.EOF = False Then
                Dim BudgetProposal As Decimal = 0
                BudgetVariabile = 0

                If Not IsNt(rrcd1.Fields("BudgetProposal").Value) Then BudgetProposal = CDec(rrcd1.Fields("BudgetProposal").Value)
                ' Each non-null column overwrites the previous one, so BudgetVariabile ends as the
                ' latest revision present: approved 1000, revised1 1200 and revised2 null give
                ' 1200. The proposal is kept apart in BudgetProposal.
                If Not IsNt(rrcd1.Fields("BudgetApproved").Value) Then BudgetVariabile = CDec(rrcd1.Fields("BudgetApproved").Value)
                If Not IsNt(rrcd1.Fields("BudgetRevised1").Value) Then BudgetVariabile = CDec(rrcd1.Fields("BudgetRevised1").Value)
                If Not IsNt(rrcd1.Fields("BudgetRevised2").Value) Then BudgetVariabile = CDec(rrcd1.Fields("BudgetRevised2").Value)
                If Not IsNt(rrcd1.Fields("BudgetRevised3").Value) Then BudgetVariabile = CDec(rrcd1.Fields("BudgetRevised3").Value)
                If Not IsNt(rrcd1.Fields("BudgetRevised4").Value) Then BudgetVariabile = CDec(rrcd1.Fields("BudgetRevised4").Value)
                If Not IsNt(rrcd1.Fields("BudgetRevised5").Value) Then BudgetVariabile = CDec(rrcd1.Fields("BudgetRevised5").Value)

                rrcd1.Update()

                'Aggiorno Progetto Archivio
                rrcd2.Open("Select * from progettiarchivio where idprogetto = " & Id_Progetto, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                If rrcd2.EOF = False Then
                    ' The NGO share is the total times the percentage in QuotaOng, rounded to two
                    ' places: 1200 at 10 gives 120.00. An empty percentage is first set to "0,00".
                    rrcd2.Fields("ammontareTotale").Value = BudgetVariabile
                    If IsNt(QuotaOng.Text) Then
                        QuotaOng.Text = "0,00"
                    End If
                    rrcd2.Fields("ContributoONG").Value = 0
                    rrcd2.Fields("PercOng").Value = QuotaOng.Text
                    rrcd2.Fields("ContributoONG").Value = Math.Round(rrcd2.Fields("ammontareTotale").Value * rrcd2.Fields("PercOng").Value / 100, 2)
                    rrcd2.Update()
                End If
                rrcd2.Close()

                ' From here on, a run-time error moves on to the next statement instead of
                ' stopping the method.
                On Error Resume Next
                rrcd2.Open("Select * from BudgetRiepilogo where idprogetto = " & Id_Progetto, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                ' BudgetRiepilogo holds the project's summary row: an existing row is updated,
                ' otherwise a new one is added.
                If rrcd2.EOF Then rrcd2.AddNew()
                rrcd2.Fields("idprogetto").Value = Id_Progetto
                rrcd2.Fields("BudgetValuta").Value = BudgetProposal
                rrcd2.Fields("BudgetEuro").Value = BudgetVariabile
                If Not IsNt(BudgetVariabile) Then
                    ' The exchange rate is the proposal divided by the current amount, to six
                    ' places: 5000 over 1200 gives 4.166667.
                    rrcd2.Fields("TassoCambio").Value = Math.Round(rrcd2.Fields("BudgetValuta").Value / BudgetVariabile, 6)
                End If
                rrcd2.Update()
                rrcd2.Close()
            End If
            rrcd1.Close()
' Reached both by falling through and by the VerificaBudget jump; either path closes the shared
' recordsets.
ExitLoadProject:
            On Error Resume Next
            Close_rrcd()
        End If

    End Sub

    ''' <summary>
    ''' Prepares the form for a new project: text boxes go to empty, "0" or "0,00", check boxes are
    ''' unchecked, id fields go to 0 and the currency id to 1001.
    ''' </summary>
    Private Sub Azzera()

        C_finanziatore = 0
        NomePrev = ""
        NomeOld = ""
        NomeFuturo = ""
        C_Sede = 0

        tipo.Text = ""
        Description_old = ""
        Number.Text = ""
        Description.Text = ""
        Iddatestart.Text = ""
        Iddateend.Text = ""
        Report.Text = "0"
        ProjectLocation.Text = ""
        kindofproject.Text = ""
        QuotaDonor.Text = "0,00"
        CheckBox1.CheckState = System.Windows.Forms.CheckState.Unchecked
        MesiExtra.Text = "0"
        DCProgetto.Text = ""
        C_ProgettoPrincipale = 0
        IdDateProroga.Text = ""
        Giorni.Text = "0,00"
        QuotaOng.Text = "0,00"
        QuotaTerzi.Text = "0,00"
        QuotaVal.Text = "0,00"
        DataCombo1.Text = ""
        DataCombo3.Text = ""
        DataComboStato.Text = ""
        C_Stato = 0
        C_Valuta = 1001
        C_Sede = 0
        C_sede_old = 0
        C_Numero_old = 0
        C_ProgettoPrincipale = 0

        Giorni.Text = 0
        GiorniFR.Text = 0
        QuoteTotali.Text = "0,00"
        MesiExtra.Text = "0"
        Titolobreve.Text = ""

        ' Combo texts are looked up by the ids just reset, so what is shown matches the stored
        ' ids.
        DataCombo3.Text = CaricaValore("valute", "descrizione", "id", C_Valuta)
        DataComboStato.Text = CaricaValore("stati", "descstato", "idstato", C_Stato)
        DCProgetto.Text = CaricaValore("Progetti", "titolobreve", "id", C_ProgettoPrincipale)

        DcFinanziatore.Text = CaricaValore("Finanziatore", "Finanziatore", "idFinanziatore", C_finanziatore)
        tipo.Text = CaricaValore("Finanziatore", "type", "idFinanziatore", C_finanziatore)
        DataCombo1.Text = CaricaValore("elencosedi", "città", "idsede", C_Sede)
        DataCombo2.Text = CaricaValore("elencosedi", "città", "idsede", 0)

        Check1.CheckState = System.Windows.Forms.CheckState.Unchecked
        Check2.CheckState = System.Windows.Forms.CheckState.Unchecked
        Check3.CheckState = System.Windows.Forms.CheckState.Unchecked
        Data0.Text = ""


    End Sub

End Class
