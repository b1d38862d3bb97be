' Drives the year-end closing form: the Load and Shown handlers prepare it, and clicks on the tab
' control refresh what it shows. Load sets defaults, removes tabs by company name, fills account
' and contact lists from SQL on the conti and contatti tables, and names per-workstation working
' tables. Shown runs after Load, removes more tabs by site and user rights, fills the remaining
' lists and resets several selections Load made. The selections are kept in variables declared
' outside these handlers (C_Progetto, C_ContoCCG, CP_Conto, C_Sede and others), and the click
' handler rewrites the combo texts from them. Each handler runs most of its body under On Error
' Resume Next, so a failing lookup or tab removal is skipped and the next step still runs.
Imports System.Management
Imports System.Data.SqlClient

Partial Friend Class ChiusurPerFineEs
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Fires on any click of the tab control and rebuilds the visible texts from the stored ids, so
    ''' a tab change always shows the accounts, contact and currencies currently held in the shared
    ''' variables.
    ''' </summary>
    Private Sub VDiffCambio1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles VDiffCambio1.Click

        On Error Resume Next

        Call Close_rrcd()
        DataComboCee.Text = ""
        ' The CEE group and ledger selections are cleared on every tab click, and the CEE box is
        ' blanked with them.
        C_GruppoCee = 0
        C_Mastro = 0
        DataComboCee.Text = ""

        ' A stored risk account is shown by name, while an unset one leaves the box empty instead
        ' of showing a failed lookup.
        If IsNothing.IsNt(C_ContoRiscP) = False Then
            Me.CBRiscP.Text = CaricaValoriControlli.CaricaValore("Conti", "NomeConto", "idConto", C_ContoRiscP)
        Else
            Me.CBRiscP.Text = ""
        End If

        If IsNothing.IsNt(C_contattoRR) = False Then
            Me.DataCombo2.Text = CaricaValoriControlli.CaricaValore("contatti", "nomesocietà", "idcontatto", C_contattoRR)
        Else
            Me.DataCombo2.Text = ""
        End If

        On Error Resume Next

        Me.DCBLineCCG.Text = CaricaValoriControlli.CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_ContoCCG)

        Me.DGADCBItem.Text = CaricaValoriControlli.CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", CP_Conto)


        ' The transitional account depends on the checkbox: unchecked uses F_IdContoTransitorio,
        ' checked uses F_IdContoTransitorioE, and the result is shown with its report code first.
        If CheckOaO.CheckState = CheckState.Unchecked Then

            C_CreditOaOng = F_IdContoTransitorio()
        Else
            C_CreditOaOng = F_IdContoTransitorioE()
        End If

        Me.T_ContoOneriOng.Text = CaricaValoriControlli.CaricaValore("conti", "ContoReport+' '+Nomeconto", "IdConto", C_CreditOaOng)

        ' These two accounts are the same ones the CBRiscP list always adds, whatever their
        ' project or ledger, so the ids picked here are also selectable there.
        C_CreditCaOng = F_ProgettiCreditiOng()
        C_DebitCaOng = F_IdContoTransitorioE()

        Me.DebitCaOng.Text = CaricaValoriControlli.CaricaValore("conti", "ContoReport+' '+Nomeconto", "IdConto", C_DebitCaOng)
        Me.CreditCaOng.Text = CaricaValoriControlli.CaricaValore("conti", "ContoReport+' '+Nomeconto", "IdConto", C_CreditCaOng)

        ' Each currency box is blanked first, so it stays empty if the lookup below fails under On
        ' Error Resume Next.
        Me.DcDest.Text = ""
        Me.DcDest.Text = CaricaValoriControlli.CaricaValore("Valute", "descrizione", "ID", C_ValutaDest)
        Me.DCOr.Text = ""
        Me.DCOr.Text = CaricaValoriControlli.CaricaValore("Valute", "descrizione", "ID", C_ValutaOr)

        ' C_DebitCaOng is also set before DebitCaOng is filled, so the box shows the account of
        ' this pass.
        C_DebitCaOng = F_IdContoTransitorioE()


        Call RidimensionaChiusuraEvdarex()



    End Sub

    ''' <summary>
    ''' Builds the form before it is shown; Shown later overwrites the start date, project and site
    ''' chosen here.
    ''' </summary>
    Private Sub ChiusurPerFineEs_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        TraduciFormChiusurPerFineEs()

        On Error Resume Next


        Errore = True

        C_Progetto = 0
        C_ContoCCG = 0
        CP_Conto = 0
        F_FiltraInroiti = False

        ' Badges that compare as text not greater than '0' become NULL: '0' and '-1' are cleared,
        ' '5' is kept, and rows already NULL are left alone because the NOT of an unknown
        ' comparison is not true.
        EseguiSqlComm("update   partitadoppia set badge = null where not badge > '0'")

        If IsNothing.IsNt(Id_Progetto) = False Then
            C_Progetto = Id_Progetto
        End If
        C_Sede = 0
        CP_Conto = 0
        F_FiltraInroiti = False

        ' With V_vellalor the fourth option is forced and the closing date is hidden.
        If V_vellalor = True Then
            Option4.Checked = True
            Label93.Visible = False
            DataChiusuraBilancio.Visible = False
        End If

        ' Only companies whose name contains EVDAREX keep TabPage16, and names containing ASIA
        ' lose five further pages as well.
        If ApriDbSede.Nome_Azienda Like "*EVDAREX*" = False Then
            With VDiffCambio1
                .TabPages.Remove(.TabPages("TabPage16"))
            End With
        End If

        If ApriDbSede.Nome_Azienda Like "*ASIA*" Then
            With VDiffCambio1
                .TabPages.Remove(.TabPages("TabPage16"))
                .TabPages.Remove(.TabPages("TabPage8"))
                .TabPages.Remove(.TabPages("TabPage2"))
                .TabPages.Remove(.TabPages("TabPage12"))
                .TabPages.Remove(.TabPages("TabPage13"))
                .TabPages.Remove(.TabPages("TabPage14"))

            End With

        End If

        ' The progress bars stay hidden until a closing run uses them.
        nr_recordCPO = 0
        ProgressBar1.Visible = False
        ProgressBar2.Visible = False

        Me.contoFdoRischiCambioA.Text = "Differenze Cambi Non R. " & CaricaValoriControlli.CaricaValore("Conti", "ContoReport+' '+NomeConto", "Idconto", Id_contoRischiCambioNReal())
        Me.contoFdoRischiCambioP.Text = "Fdo Rischi Cambi Pass." & CaricaValoriControlli.CaricaValore("Conti", "ContoReport+' '+NomeConto", "Idconto", Id_contoFdoRischiCambioP())

        Me.TextBox1.Text = "Crediti Finanziatori Italia "
        Me.TextBox2.Text = "Crediti Finanziatori Loco   "
        Me.TextBox3.Text = "Introiti dal Donor          "
        Me.TextBox4.Text = CaricaValoriControlli.CaricaValore("Conti", "ContoReport+' '+NomeConto", "Idconto", Id_ContoCreditiDonor())
        Me.TextBox5.Text = CaricaValoriControlli.CaricaValore("Conti", "ContoReport+' '+NomeConto", "Idconto", Id_ContoCreditiDonorLoco())

        ' CP_Conto holds the income account only long enough to fill TextBox6 and set
        ' CheckIntroiti from F_Patrimoniale, then goes back to 0 so later steps start with no item
        ' account.
        CP_Conto = Id_ContoIntroiti()

        Me.TextBox6.Text = CaricaValoriControlli.CaricaValore("Conti", "ContoReport+' '+NomeConto", "Idconto", CP_Conto)
        Me.CheckIntroiti.CheckState = CheckState.Unchecked

        If F_Patrimoniale(CP_Conto) Then
            Me.CheckIntroiti.CheckState = CheckState.Checked
        End If


        CP_Conto = 0

        Me.DcProgettoL.Text = CaricaValoriControlli.CaricaValore("progetti", "titolobreve", "id", C_Progetto)

        Me.DCSede.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", C_Sede)


        ' The item list holds only ledger 4 accounts of project 10000001 whose group code starts
        ' with D., E. or B.14.
        sql = "SELECT     P.IdConto, P.ContoReport + ' ' + P.NomeConto AS nomeconto"

        sql = sql & vbCrLf & " FROM        conti AS P "
        sql = sql & vbCrLf & " where idprogetto = 10000001 and idmastro = 4 "
        sql = sql & vbCrLf & " and (idgruppi like 'D.%' OR idgruppi like 'E.%' or Idgruppi like 'B.14%') "
        sql = sql & vbCrLf & " ORDER BY NomeConto"


        Call CaricaValoriControlli.CaricaCB3(DGADCBItem, sql, "Nomeconto", "idconto")

        ' AND binds tighter than OR, so the project, ledger 2 or 3, non-C.IV, transfer-account and
        ' registry-type filters apply together, while the two accounts added at the end are listed
        ' whatever project or ledger they belong to.
        sql = "Select idconto, ContoReport + ' ' + NomeConto as NomeConto from conti"
        sql = sql & vbCrLf & " where (idprogetto = 10000001) "
        sql = sql & vbCrLf & " and (( idmastro = 2   OR idmastro = 3 )"
        sql = sql & vbCrLf & " and NOT (IdGruppi like 'C.IV%')"
        sql = sql & vbCrLf & " and NOT ("
        ' F_ContoTransfersDaLoco is excluded twice; the repeat changes nothing in the result.
        sql = sql & vbCrLf & "      IDConto =  " & F_ContoInvii()
        sql = sql & vbCrLf & "      OR IDConto =  " & F_ContoTransfersDaLoco
        sql = sql & vbCrLf & "      OR IDConto =  " & F_ContoTransfers
        sql = sql & vbCrLf & "       OR IDConto =  " & F_ContoPrestitiAProgetti
        sql = sql & vbCrLf & "       OR IDConto =  " & F_ContoTransfersDaLoco
        sql = sql & vbCrLf & "       OR IDConto =  " & F_ContoInviiDaloco
        sql = sql & vbCrLf & "       OR IDConto =  " & F_ContoInviiTraloco
        sql = sql & vbCrLf & "       OR IDConto =  " & Id_ContoIntroiti
        sql = sql & vbCrLf & "      ) "
        ' An account is left out when any tipoanagrafica row links it to registry type 2, 3, 4, 7
        ' or 9 to 19, the same types the contact list below excludes.
        sql = sql & vbCrLf & " and not exists (select idconto from tipoanagrafica "
        sql = sql & vbCrLf & "                  where idconto = Conti.idconto"
        sql = sql & vbCrLf & "                  AND (IdTipoAnagrafica = 7"
        sql = sql & vbCrLf & "                  OR IdTipoAnagrafica = 2"
        sql = sql & vbCrLf & "                  OR IdTipoAnagrafica = 3"
        sql = sql & vbCrLf & "                  OR IdTipoAnagrafica = 4"
        sql = sql & vbCrLf & "                  OR IdTipoAnagrafica between 9 and 19"
        sql = sql & vbCrLf & "                  ))"
        sql = sql & vbCrLf & "  )"
        sql = sql & vbCrLf & " OR IDConto =  " & F_ProgettiCreditiOng()
        sql = sql & vbCrLf & " OR IDConto =  " & F_IdContoTransitorioE()
        sql = sql & vbCrLf & " ORDER BY NomeConto"

        Call CaricaValoriControlli.CaricaCB3(CBRiscP, sql, "Nomeconto", "idconto")

        ' Each contact shows as name plus badge, ordered by that same text, and the box starts
        ' empty so no contact is preselected.
        sql = "SELECT  "
        sql = sql & vbCrLf & "IdContatto"
        sql = sql & vbCrLf & ", NomeSocietà + ' ' + Badge as nomesocietà "
        sql = sql & vbCrLf & "From contatti "
        sql = sql & vbCrLf & " WHERE NOT (IdTipoAnagrafica = 7"
        sql = sql & vbCrLf & "            OR IdTipoAnagrafica = 2"
        sql = sql & vbCrLf & "            OR IdTipoAnagrafica = 3"
        sql = sql & vbCrLf & "            OR IdTipoAnagrafica = 4"
        sql = sql & vbCrLf & "            OR IdTipoAnagrafica between 9 and 19 )"
        sql = sql & vbCrLf & "ORDER BY "
        sql = sql & vbCrLf & "NomeSocietà + ' ' + Badge"
        Call CaricaValoriControlli.CaricaCB2(Me.DataCombo2, sql, "nomesocietà", "idcontatto")
        Me.DataCombo2.Text = ""
        Me.CheckOaO.CheckState = CheckState.Unchecked

        ' Suffixing the workstation name gives each PC its own working tables, so closings run
        ' from two machines do not write into the same table.
        NomeTabellaArrDC = "TMPArrotondaEDc" & ApriDbSede.NomePc
        NomeTabellaArr = "TMPArrotonda" & ApriDbSede.NomePc

        NomeTabellaC_Trasf = "ChiusuraTrasf" & ApriDbSede.NomePc
        NomeTabellaDareC_Trasf = "ChiusuraDareTrasf" & ApriDbSede.NomePc

        NomeTabellaRR = "ChiusuraRatei" & ApriDbSede.NomePc


        Dim dcp As Date

        dcp = F_DataBilancio()

        ' Empty dates default to the year after the balance date: a balance date in year Y gives 1
        ' January to 31 December of Y+1, and the transaction date follows the end date.
        If IsNothing.IsNt(DataFine.Text) Then
            DataFine.Text = DateSerial(Year(dcp) + 1, 12, 31)
            DataTransazione.Text = DateSerial(Year(dcp) + 1, 12, 31)
        End If
        If IsNothing.IsNt(DataInizio.Text) Then
            DataInizio.Text = DateSerial(Year(dcp) + 1, 1, 1)
        End If
        DataInizio.Focus()
        ' When the cost-accounting option is on, all four related checkboxes start checked,
        ' overriding the unchecked state set for CheckOaO above.
        If F_UsaCaEconomico() Then
            Check2CPO.CheckState = CheckState.Checked
            CheckCf.CheckState = CheckState.Checked
            Check2.CheckState = CheckState.Checked
            CheckOaO.CheckState = CheckState.Checked
        End If
        DataChiusuraBilancio.Text = Id_DataChiusuraEsercizio
        ' Lists the CEE reclassification lines that have at least one partitadoppia row in a group
        ' of macro 2 or 3; the GROUP BY leaves one entry per line however many postings match.
        TblInput = " select "
        TblInput = TblInput & "  GruppiCogeRiclCee.IdAutonumber as ID "
        TblInput = TblInput & ", GruppiCogeRiclCee.idcodice +' ' +  GruppiCogeRiclCee.conto as conto "
        TblInput = TblInput & " FROM "
        TblInput = TblInput & " GruppiCogeRiclCee "
        TblInput = TblInput & "  INNER JOIN   GruppiCoge ON GruppiCogeRiclCee.IDMacroContiCoge = GruppiCoge.IDMacro "
        TblInput = TblInput & "  INNER JOIN   partitadoppia ON GruppiCoge.IDGruppo = partitadoppia.idgruppo"
        TblInput = TblInput & " WHERE  GruppiCoge.idMacro between 2 and 3"
        TblInput = TblInput & "  GROUP BY "
        TblInput = TblInput & "  GruppiCogeRiclCee.IdAutonumber "
        TblInput = TblInput & ", GruppiCogeRiclCee.idcodice +' ' +  GruppiCogeRiclCee.conto "
        TblInput = TblInput & " ORDER BY "
        TblInput = TblInput & "  idcodice +' ' +  conto "

        Call CaricaValoriControlli.CaricaCB1(DataComboCee, TblInput, "conto", "Id")

        DataComboCee.Text = ""


    End Sub

    ''' <summary>
    ''' Runs once the form is visible and overrides part of what Load set, including the start date,
    ''' which is replaced with Id_DataEsercizio whatever default Load chose.
    ''' </summary>
    Private Sub ChiusurPerFineEs_Shown(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Shown
        On Error Resume Next

        ' Any site other than 1 loses nine tabs, in addition to the pages removed by company name.
        If Id_SedeGlobale <> 1 Then
            With VDiffCambio1
                .TabPages.Remove(.TabPages("TabPage5"))
                .TabPages.Remove(.TabPages("TabPage6"))
                .TabPages.Remove(.TabPages("TabPage7"))
                .TabPages.Remove(.TabPages("TabPage9"))
                .TabPages.Remove(.TabPages("TabPage10"))
                .TabPages.Remove(.TabPages("TabPage11"))
                .TabPages.Remove(.TabPages("TabPage12"))
                .TabPages.Remove(.TabPages("TabPage13"))
                .TabPages.Remove(.TabPages("TabPage14"))
            End With
        End If

        If ApriDbSede.Nome_Azienda Like "*EVDAREX*" = False Then
            With VDiffCambio1
                .TabPages.Remove(.TabPages("TabPage16"))
            End With
        End If

        If ApriDbSede.Nome_Azienda Like "*asia*" Then
            With VDiffCambio1
                .TabPages.Remove(.TabPages("TabPage16"))
                .TabPages.Remove(.TabPages("TabPage8"))
                .TabPages.Remove(.TabPages("TabPage2"))
                .TabPages.Remove(.TabPages("TabPage12"))
                .TabPages.Remove(.TabPages("TabPage13"))
                .TabPages.Remove(.TabPages("TabPage14"))
            End With
        End If

        ' Without user enablement, the closing balance date is hidden and TabPage11 is removed.
        If F_abilitazioneUtenti() = False Then
            Label93.Visible = False
            DataChiusuraBilancio.Visible = False
            Me.VDiffCambio1.TabPages.Remove(Me.VDiffCambio1.TabPages("TabPage11"))

        End If

        C_Progetto = 0
        nr_recordCCG = 0
        C_ContoCCG = 0
        C_Sede = 0

        DataInizio.Text = Id_DataEsercizio

        On Error Resume Next
        Errore = True

        C_Progetto = 0
        If IsNothing.IsNt(Id_Progetto) = False Then
            C_Progetto = Id_Progetto
        End If
        C_Sede = 0
        CP_Conto = 0
        If V_vellalor = True Then
            Option4.Checked = True
        End If


        Call CaricaDcSedi()


        Call CaricaValute()

        Call CaricaBItemDC()



        ' Report codes ending in .0, .00, .000 or .0000 are left out, so a code ending .00 is
        ' skipped while one ending .01 is listed.
        sql = "SELECT     P.IdConto, P.ContoReport + ' ' + P.NomeConto AS nomeconto"

        sql = sql & vbCrLf & " FROM        conti AS P "
        sql = sql & vbCrLf & " where (idmastro =1  OR idmastro  =4)"
        sql = sql & vbCrLf & " and (IdProgetto = 10000001)"
        sql = sql & vbCrLf & " and NOT (ContoReport like '%.0'"
        sql = sql & vbCrLf & "  OR ContoReport like '%.00'"
        sql = sql & vbCrLf & "  OR ContoReport like '%.000'"
        sql = sql & vbCrLf & "  OR ContoReport like '%.0000')"

        sql = sql & vbCrLf & " order by  P.ContoReport + ' ' + P.NomeConto"

        Call CaricaValoriControlli.CaricaCB(DCBLineCCG, sql, "nomeconto", "IdConto")


        Me.DCBLineCCG.Text = CaricaValoriControlli.CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_ContoCCG)

        '#######################################################################################################
        '  Conti Utili
        '#######################################################################################################

        sql = "Select"
        ' Only accounts held in TabellaContiUtili rows with Id 26 to 29 or 18 to 19 are offered,
        ' grouped so each account appears once.
        sql = sql & vbCrLf & "T.idconto"
        sql = sql & vbCrLf & ", C.ContoReport + ' ' + C.NomeConto AS nomeconto"
        sql = sql & vbCrLf & " FROM "
        sql = sql & vbCrLf & " TabellaContiUtili AS T "
        sql = sql & vbCrLf & " INNER JOIN conti AS C  ON T.IDConto = C.IdConto "

        sql = sql & vbCrLf & " WHERE T.Id between 26 and 29"
        sql = sql & vbCrLf & " OR T.Id between 18 and 19"

        sql = sql & vbCrLf & " GROUP BY "
        sql = sql & vbCrLf & " T.idconto"
        sql = sql & vbCrLf & ", C.ContoReport + ' ' + C.NomeConto"
        sql = sql & vbCrLf & " order by"
        sql = sql & vbCrLf & "  C.ContoReport + ' ' + C.NomeConto"

        Call CaricaValoriControlli.CaricaCB(Me.CBDiffCambiNR, sql, "nomeconto", "IdConto")


        ' The selected unrealised exchange-difference account comes from Id_contoRischiCambioNReal
        ' and is shown in the box just filled.
        C_DifferenzeCambio = CInt(Id_contoRischiCambioNReal())


        Me.CBDiffCambiNR.Text = CaricaValoriControlli.CaricaValore("conti", "ContoReport+' '+Nomeconto", "IdConto", C_DifferenzeCambio)


        Call CaricaDcProgetti()


        '#################################################################################################
        '   DETERMINA TABELLE TEMPORANEE di lavoro
        '#################################################################################################

        On Error Resume Next


        ' These names follow the same per-workstation rule as the working tables named in Load.
        NomeTabellaCCG = "ChiusuraOng" & ApriDbSede.NomePc
        NomeTabellaUFC = "UtilizzaFdoCambi" & ApriDbSede.NomePc

        If IsNothing.IsNt(Id_Progetto) = False Then
            C_Progetto = Id_Progetto
        End If

        On Error Resume Next
        ' Postings with no contact get 0 instead of NULL, so they carry a plain number in the
        ' contact column.
        EseguiSqlComm(" update PartitaDoppia set idcontatto = 0 where idcontatto is null")

        On Error GoTo L0


        On Error Resume Next

        PosStart1 = 0
        PosDgv1 = 0


        ' The project selection ends at 0 here, so the project box below is looked up with 0
        ' whatever Id_Progetto held.
        C_Progetto = 0
        nr_record = 0

        Call CaricaValoriControlli.CaricaCBValute(DCOr)
        Call CaricaValoriControlli.CaricaCBValute(DcDest)

        On Error Resume Next
        Me.DcProgettoL.Text = CaricaValoriControlli.CaricaValore("progetti", "titolobreve", "id", C_Progetto)


        Call RidimensionaDataGrDataSede()

        DataInizio.Focus()

        Me.WindowState = FormWindowState.Normal

        Exit Sub
' Reached only while On Error GoTo L0 is the active handler; it shows the error text and resumes
' at the statement after the one that failed.
L0:

        MsgBox(Err.Description)
        Resume Next


    End Sub

End Class
