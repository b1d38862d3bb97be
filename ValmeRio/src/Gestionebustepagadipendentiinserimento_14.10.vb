' Posts one employee payslip. RegistraStipendi turns the form's amounts into double-entry rows in
' partitadoppia under one transaction number, then writes the payslip header in BusteTesta and
' copies the project rows of the working table Tabella_Buste into BusteDettaglio. The rows go in a
' fixed order: net pay, then the INPS, INAIL and other-fund payables, then ContabilizzaIrpef, then
' employer cost rows (either whole or split by each project row's share of gross pay), and last
' the rounding difference. Amounts come from the form's text boxes. Contact, sedi, currency,
' reporting project and the transaction number iii come from variables defined outside the method.
' Errors are skipped statement by statement. Once the contact is found, the working tables are
' emptied at the end, even when opening the header fails.
Partial Class Gestionebustepagadipendentiinserimento_14
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Writes the whole posting for the payslip on the form. Every ledger row goes through the
    ''' single recordset rrcd4 with the same transaction number iii. The header goes through rrcd5
    ''' and the detail copy through rrcd14. rrcd0 serves first for the contact and later for the
    ''' project rows. The Debito or Credito choice in Combo1 picks the side of every ledger row, so
    ''' switching it mirrors the whole entry.
    ''' </summary>
    Private Sub RegistraStipendi()
        ' Every failing statement below is skipped and the next one runs. A text box that CDbl
        ' cannot convert leaves its variable at 0, and a failed Open or Update does not stop the
        ' rows after it.
        On Error Resume Next
        Ridimensiona_dettaglio()
        Dim St As String
        Dim EmolumentoNetto As Double
        Dim AltriFondi As Double
        Dim AltriFondiD As Double
        Dim INAILD As Double
        Dim INAILDIP As Double
        Dim INPSDIP As Double
        Dim INPSD As Double
        Dim Donazione As Double
        Dim Emolumentolordo As Double
        Dim TotaleImponibile As Double
        ' percarr holds the current project row's share of gross pay, in percent. SomTotpercarr is
        ' the sum of the shares posted so far. Both start at 0 and are declared outside the loop,
        ' so they carry over from one project row to the next.
        Dim percarr As Decimal
        Dim SomTotpercarr As Double
        percarr = 0
        SomTotpercarr = 0
        ' arr1, somtotinps and somtotaltrifondi total the employer INAIL, INPS and other-fund
        ' amounts already split across project rows. arr, arrInps and arrAltriFondi hold the share
        ' for the current row. The totals start at 0 (somtotaltrifondi through the Double default)
        ' and are only ever added to during the loop.
        Dim somtotinps As Double = 0
        Dim arr1 As Double = 0
        Dim arrInps As Double = 0
        Dim arrAltriFondi As Double
        Dim arr As Double = 0
        Dim somtotaltrifondi As Double

        Dim scost As Double
        ' CDbl reads the text under the current culture. Text it cannot convert leaves scost at 0,
        ' and the difference below is then just minus ArrPrecedente.
        scost = CDbl(ArrAttuale.Text)
        Dim scost0 As Double
        scost0 = CDbl(ArrPrecedente.Text)
        ' The rounding to post is this payslip's rounding minus the previous one. Example:
        ' ArrAttuale 0.37 and ArrPrecedente 0.12 give 0.25.
        scost = Math.Round(scost - scost0, 2)
        ' The local EmolumentoNetto and Emolumentolordo share their names with text boxes on the
        ' form, so Me. is needed to reach the controls. From here on, the bare names mean the
        ' local Doubles.
        EmolumentoNetto = CDbl(Me.EmolumentoNetto.Text) + 0
        AltriFondi = CDbl(Me.AltriFondiDipendente.Text) + 0
        AltriFondiD = CDbl(Me.AltriFondiDatore.Text) + 0
        INAILD = CDbl(Me.InailDatore.Text) + 0
        INAILDIP = CDbl(Me.InailDipendente.Text) + 0
        INPSDIP = CDbl(Me.InpsDipendente.Text) + 0
        INPSD = CDbl(Me.InpsDatore.Text) + 0
        ' Donazione is not read from the form, so the header below always stores 0 for it.
        Donazione = 0
        Emolumentolordo = CDbl(Me.Emolumentolordo.Text) + 0
        TotaleImponibile = CDbl(Me.TotaleImponibile.Text) + 0

        On Error Resume Next
        ' The contact supplies the name used in the fund descriptions, the default sede of
        ' competence and the registry type. Nothing is posted until it is found.
        VariabiliComuni.sql = "select * from contatti where idcontatto = " & C_Contatto
        rrcd0.Open(VariabiliComuni.sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        ' When the contact is not found, nothing is posted and the temporary tables are not
        ' cleared.
        If rrcd0.EOF Then
            rrcd0.Close()

        Else

            ' collaboratore goes into the INPS, INAIL and other-fund descriptions.
            ' C_SedeCompetenza, overwritten here from the contact, becomes idsedecompetenza on
            ' every ledger row and idsede on the header.
            collaboratore = CStr(rrcd0.Fields("nomesocietà").Value)
            C_SedeCompetenza = rrcd0.Fields("idsede").Value
            TipoAnagrafica = CDbl(rrcd0.Fields("idtipoanagrafica").Value)
            rrcd0.Close()
            ' conto1 is reused on every row as the numeric account whose group and project are
            ' looked up. arrot carries the rounding difference as a Decimal for
            ' Registra_arrotondamento.
            Dim conto1 As Double
            Dim arrot As Decimal

            ' A project id above 10000001 replaces the contact's sede with the project's sede. An
            ' empty sede also falls back to the project's sede.
            If Not IsNothing.IsNt(C_ProgettoRendiconto) And C_ProgettoRendiconto > 10000001 Then
                C_SedeCompetenza = Funzioni.Sede_progetto(C_ProgettoRendiconto)
            End If
            If IsNothing.IsNt(C_SedeCompetenza) = True Then
                C_SedeCompetenza = Funzioni.Sede_progetto(C_ProgettoRendiconto)
            End If

            ' Every ledger row below and the BusteTesta header are keyed by iii, so this runs
            ' before the first row is written.
            AggiornaProgressivoPrimaNotaBP(iii)


            On Error Resume Next
            ' Descriptions are capped at 60 characters. The later rows apply the same limit with
            ' Len and Mid.
            St = "Emolumento " & DataCombo1.Text & " " & Databusta.Text
            St = Strings.Left(St, 60)

            ' Opened only as a target for AddNew. All ledger rows of this payslip are appended
            ' through this one recordset, which stays open until the rounding has been posted.
            TblOutput = "select * from partitadoppia where idtransazione =0"
            rrcd4.Open(TblOutput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            ' Net pay row, charged to C_Conto. Each later block repeats this field list, so a
            ' field set only here appears only on the net pay row.
            rrcd4.AddNew()
            rrcd4.Fields("idsedecompetenza").Value = C_SedeCompetenza
            rrcd4.Fields("idsedeamm").Value = C_SedeAmm
            ' Both the transaction date and the invoice date take the payslip date. DataReport,
            ' set further down, is the separate reporting date.
            rrcd4.Fields("dataTransazione").Value = Databusta.Text
            rrcd4.Fields("dataFattura").Value = Databusta.Text
            rrcd4.Fields("Description").Value = St
            rrcd4.Fields("Ref_Nr").Value = ""
            ' NrPr.Text is a String, so IsDBNull returns False and NrPr is copied on every row,
            ' even when the box is empty.
            If IsDBNull(NrPr.Text) = False Then rrcd4.Fields("NrPr").Value = NrPr.Text
            rrcd4.Fields("idconto").Value = C_Conto

            ' Group and project are derived from the account, so idconto has to be set before
            ' them.
            conto1 = CDbl(rrcd4.Fields("idconto").Value)
            rrcd4.Fields("IdGruppo").Value = Funzioni_base.Conto_Collegato(conto1)
            rrcd4.Fields("idprogetto").Value = Funzioni_base.Progetto_Collegato(conto1)
            rrcd4.Fields("idContatto").Value = C_Contatto
            rrcd4.Fields("DataReport").Value = DataReport.Text
            ' All four amount columns start at 0. After the side is chosen and a negative value is
            ' flipped, at most one euro column holds the amount and the other stays 0.
            rrcd4.Fields("importodepositi").Value = 0
            rrcd4.Fields("importoprelievi").Value = 0
            rrcd4.Fields("eurodepositi").Value = 0
            rrcd4.Fields("europrelievi").Value = 0


            ' For Debito the net pay goes to prelievi, otherwise to depositi. All payable rows
            ' follow the same choice, and all cost rows take the other side.
            If Combo1.Text = "Debito" Then
                rrcd4.Fields("europrelievi").Value = EmolumentoNetto
            Else
                rrcd4.Fields("eurodepositi").Value = EmolumentoNetto
            End If
            ' A negative amount is moved to the opposite column as a positive value. Example:
            ' europrelievi -50 becomes eurodepositi 50 and europrelievi 0. The depositi check runs
            ' second, so a value just flipped is not flipped back, and both columns end
            ' non-negative.
            If rrcd4.Fields("europrelievi").Value < 0 Then
                rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * -1
                rrcd4.Fields("europrelievi").Value = 0
            End If

            If rrcd4.Fields("eurodepositi").Value < 0 Then
                rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * -1
                rrcd4.Fields("eurodepositi").Value = 0
            End If
            ' idsede is the local sede Id_SedeGlobale. It is distinct from the sede of competence
            ' and the administrative sede set at the top of the row.
            rrcd4.Fields("IdValuta").Value = C_Valuta
            rrcd4.Fields("idsede").Value = Id_SedeGlobale
            rrcd4.Fields("numerotransazione").Value = iii
            rrcd4.Fields("idprogettorendiconto").Value = C_ProgettoRendiconto
            rrcd4.Fields("idprogettoadmin").Value = 0
            ' A badge is written only for accounts that use one, and it is taken from the contact.
            If F_UsaBadge(rrcd4.Fields("idconto").Value) = True Then rrcd4.Fields("Badge").Value = F_Badge(C_Contatto)
            On Error Resume Next
            ' DValuta and AValuta are zeroed here and then set again to the importo columns times
            ' 0, so they end at 0.
            rrcd4.Fields("DValuta").Value = 0
            rrcd4.Fields("AValuta").Value = 0
            ' Only for IdValuta 1001 do the importo columns mirror the euro columns. For any other
            ' currency they stay at the 0 set above.
            If rrcd4.Fields("IdValuta").Value = 1001 Then
                rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
                rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
            End If
            rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
            rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0
            rrcd4.Update()
            ' The INPS, INAIL and other-fund payable rows are each skipped when IsNothing.IsNt
            ' reports their combined amount as empty.
            If IsNothing.IsNt(INPSDIP + INPSD) = True Then GoTo INAIL

            ' INPS payable row, on the account FF_InpsP gives for the contact. Group and project
            ' then follow from that account, as on the net pay row.
            rrcd4.AddNew()
            rrcd4.Fields("idsedecompetenza").Value = C_SedeCompetenza
            rrcd4.Fields("idsedeamm").Value = C_SedeAmm
            rrcd4.Fields("dataTransazione").Value = Databusta.Text
            rrcd4.Fields("dataFattura").Value = Databusta.Text
            St = "INPS  " & collaboratore & "  " & DataReport.Text
            If Len(St) < 61 Then
                rrcd4.Fields("Description").Value = St
            Else
                rrcd4.Fields("Description").Value = Mid(St, 1, 60)
            End If

            rrcd4.Fields("Ref_Nr").Value = ""
            If IsDBNull(NrPr.Text) = False Then rrcd4.Fields("NrPr").Value = NrPr.Text
            rrcd4.Fields("idconto").Value = FF_InpsP(C_Contatto)
            conto1 = CDbl(rrcd4.Fields("idconto").Value)
            rrcd4.Fields("IdGruppo").Value = Funzioni_base.Conto_Collegato(conto1)
            rrcd4.Fields("idprogetto").Value = Funzioni_base.Progetto_Collegato(conto1)
            ' Only the net pay row carries the contact; the fund payable rows use 0.
            rrcd4.Fields("idContatto").Value = 0
            rrcd4.Fields("DataReport").Value = DataReport.Text
            rrcd4.Fields("importodepositi").Value = 0
            rrcd4.Fields("importoprelievi").Value = 0
            rrcd4.Fields("eurodepositi").Value = 0
            rrcd4.Fields("europrelievi").Value = 0


            If Combo1.Text = "Debito" Then
                ' Employee and employer INPS are posted together as one payable, on the same side
                ' as net pay. The employer part is offset by its own cost row further down.
                rrcd4.Fields("europrelievi").Value = INPSDIP + INPSD
            Else
                rrcd4.Fields("eurodepositi").Value = INPSDIP + INPSD
            End If
            If rrcd4.Fields("europrelievi").Value < 0 Then
                rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * -1
                rrcd4.Fields("europrelievi").Value = 0
            End If

            If rrcd4.Fields("eurodepositi").Value < 0 Then
                rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * -1
                rrcd4.Fields("eurodepositi").Value = 0
            End If
            rrcd4.Fields("IdValuta").Value = C_Valuta
            rrcd4.Fields("idsede").Value = Id_SedeGlobale
            rrcd4.Fields("numerotransazione").Value = iii
            rrcd4.Fields("idprogettorendiconto").Value = C_ProgettoRendiconto
            rrcd4.Fields("idprogettoadmin").Value = 0
            If F_UsaBadge(rrcd4.Fields("idconto").Value) = True Then rrcd4.Fields("Badge").Value = F_Badge(C_Contatto)
            rrcd4.Fields("DValuta").Value = 0
            rrcd4.Fields("AValuta").Value = 0
            If rrcd4.Fields("IdValuta").Value = 1001 Then
                rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
                rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
            End If
            rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
            rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0
            rrcd4.Update()
INAIL:
            If IsNothing.IsNt(INAILDIP + INAILD) = True Then GoTo ONERIONG

            ' INAIL payable row, on the account FF_InailP gives for the contact, with the contact
            ' field left at 0.
            rrcd4.AddNew()
            rrcd4.Fields("idsedecompetenza").Value = C_SedeCompetenza
            rrcd4.Fields("idsedeamm").Value = C_SedeAmm
            rrcd4.Fields("dataTransazione").Value = Databusta.Text
            rrcd4.Fields("dataFattura").Value = Databusta.Text
            St = "INAIL " & collaboratore & "  " & DataReport.Text
            If Len(St) < 61 Then
                rrcd4.Fields("Description").Value = St
            Else
                rrcd4.Fields("Description").Value = Mid(St, 1, 60)
            End If

            rrcd4.Fields("Ref_Nr").Value = ""
            If IsDBNull(NrPr.Text) = False Then rrcd4.Fields("NrPr").Value = NrPr.Text
            rrcd4.Fields("idContatto").Value = 0
            rrcd4.Fields("idconto").Value = FF_InailP(C_Contatto)

            conto1 = CDbl(rrcd4.Fields("idconto").Value)
            rrcd4.Fields("IdGruppo").Value = Funzioni_base.Conto_Collegato(conto1)
            rrcd4.Fields("idprogetto").Value = Funzioni_base.Progetto_Collegato(conto1)
            rrcd4.Fields("DataReport").Value = DataReport.Text
            rrcd4.Fields("importodepositi").Value = 0
            rrcd4.Fields("importoprelievi").Value = 0
            rrcd4.Fields("eurodepositi").Value = 0
            rrcd4.Fields("europrelievi").Value = 0

            If Combo1.Text = "Debito" Then
                ' Employee and employer INAIL form one payable here too, on the net pay side. The
                ' employer part is offset later by the INAIL cost row or by the split INAIL
                ' shares.
                rrcd4.Fields("europrelievi").Value = INAILDIP + INAILD
            Else
                rrcd4.Fields("eurodepositi").Value = INAILDIP + INAILD
            End If
            If rrcd4.Fields("europrelievi").Value < 0 Then
                rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * -1
                rrcd4.Fields("europrelievi").Value = 0
            End If

            If rrcd4.Fields("eurodepositi").Value < 0 Then
                rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * -1
                rrcd4.Fields("eurodepositi").Value = 0
            End If
            rrcd4.Fields("IdValuta").Value = C_Valuta
            rrcd4.Fields("idsede").Value = Id_SedeGlobale
            rrcd4.Fields("numerotransazione").Value = iii
            rrcd4.Fields("idprogettorendiconto").Value = C_ProgettoRendiconto
            rrcd4.Fields("idprogettoadmin").Value = 0
            If F_UsaBadge(rrcd4.Fields("idconto").Value) = True Then rrcd4.Fields("Badge").Value = F_Badge(C_Contatto)

            rrcd4.Fields("DValuta").Value = 0
            rrcd4.Fields("AValuta").Value = 0
            If rrcd4.Fields("IdValuta").Value = 1001 Then
                rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
                rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
            End If
            rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
            rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0
            rrcd4.Update()
ONERIONG:

            If IsNothing.IsNt(AltriFondiD + AltriFondi) = True Then GoTo IRPEF

            ' Payable row for the employee and employer other funds, on the account FF_AltriFondiP
            ' gives for the contact.
            rrcd4.AddNew()
            rrcd4.Fields("idsedecompetenza").Value = C_SedeCompetenza
            rrcd4.Fields("idsedeamm").Value = C_SedeAmm
            rrcd4.Fields("dataTransazione").Value = Databusta.Text
            rrcd4.Fields("dataFattura").Value = Databusta.Text
            St = "AltriFondi  " & collaboratore & "  " & DataReport.Text
            If Len(St) < 61 Then
                rrcd4.Fields("Description").Value = St
            Else
                rrcd4.Fields("Description").Value = Mid(St, 1, 60)
            End If

            rrcd4.Fields("Ref_Nr").Value = ""
            If IsDBNull(NrPr.Text) = False Then rrcd4.Fields("NrPr").Value = NrPr.Text
            rrcd4.Fields("idconto").Value = FF_AltriFondiP(C_Contatto)
            conto1 = CDbl(rrcd4.Fields("idconto").Value)
            rrcd4.Fields("IdGruppo").Value = Funzioni_base.Conto_Collegato(conto1)
            rrcd4.Fields("idprogetto").Value = Funzioni_base.Progetto_Collegato(conto1)
            rrcd4.Fields("idContatto").Value = 0
            rrcd4.Fields("DataReport").Value = DataReport.Text
            rrcd4.Fields("importodepositi").Value = 0
            rrcd4.Fields("importoprelievi").Value = 0
            rrcd4.Fields("eurodepositi").Value = 0
            rrcd4.Fields("europrelievi").Value = 0

            If Combo1.Text = "Debito" Then
                rrcd4.Fields("europrelievi").Value = AltriFondi + AltriFondiD
            Else
                rrcd4.Fields("eurodepositi").Value = AltriFondi + AltriFondiD
            End If
            If rrcd4.Fields("europrelievi").Value < 0 Then
                rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * -1
                rrcd4.Fields("europrelievi").Value = 0
            End If

            If rrcd4.Fields("eurodepositi").Value < 0 Then
                rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * -1
                rrcd4.Fields("eurodepositi").Value = 0
            End If
            rrcd4.Fields("IdValuta").Value = C_Valuta
            rrcd4.Fields("idsede").Value = Id_SedeGlobale
            rrcd4.Fields("numerotransazione").Value = iii
            rrcd4.Fields("idprogettorendiconto").Value = C_ProgettoRendiconto
            rrcd4.Fields("idprogettoadmin").Value = 0
            If F_UsaBadge(rrcd4.Fields("idconto").Value) = True Then rrcd4.Fields("Badge").Value = F_Badge(C_Contatto)
            rrcd4.Fields("DValuta").Value = 0
            rrcd4.Fields("AValuta").Value = 0
            If rrcd4.Fields("IdValuta").Value = 1001 Then
                rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
                rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
            End If
            rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
            rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0
            rrcd4.Update()
IRPEF:
            ' Runs after the payable rows and before the employer cost rows, in both branches
            ' below.
            ContabilizzaIrpef()
            ' When the grid has no rows or there is no gross pay to divide by, employer charges
            ' are posted whole to the contact's cost accounts. Otherwise they are split across the
            ' rows of Tabella_Buste in the Else branch.
            If IsNothing.IsNt(DataGrid1.Rows.Count) = True Or IsNothing.IsNt(Emolumentolordo) = True Then
                ' In this branch each employer cost row is skipped when its amount is 0.
                If INAILD = 0 Then GoTo DIp1

                ' Employer INAIL cost, charged whole to the contact's account from FF_InailE, with
                ' group and project taken from that account. This branch writes no cost rows for
                ' gross pay; only the Else branch posts the rows of Tabella_Buste.
                rrcd4.AddNew()
                rrcd4.Fields("idsedecompetenza").Value = C_SedeCompetenza
                rrcd4.Fields("idsedeamm").Value = C_SedeAmm
                rrcd4.Fields("dataTransazione").Value = Databusta.Text
                rrcd4.Fields("dataFattura").Value = Databusta.Text
                St = "INAIL " & collaboratore & "  " & DataReport.Text
                If Len(St) < 61 Then
                    rrcd4.Fields("Description").Value = St
                Else
                    rrcd4.Fields("Description").Value = Mid(St, 1, 60)
                End If

                rrcd4.Fields("Ref_Nr").Value = ""
                If IsDBNull(NrPr.Text) = False Then rrcd4.Fields("NrPr").Value = NrPr.Text
                rrcd4.Fields("idconto").Value = FF_InailE(C_Contatto)

                conto1 = CDbl(rrcd4.Fields("idconto").Value)
                rrcd4.Fields("IdGruppo").Value = Funzioni_base.Conto_Collegato(conto1)
                rrcd4.Fields("idprogetto").Value = Funzioni_base.Progetto_Collegato(conto1)
                rrcd4.Fields("idContatto").Value = 0
                rrcd4.Fields("DataReport").Value = DataReport.Text
                rrcd4.Fields("importodepositi").Value = 0
                rrcd4.Fields("importoprelievi").Value = 0
                rrcd4.Fields("eurodepositi").Value = 0
                rrcd4.Fields("europrelievi").Value = 0

                If Combo1.Text = "Debito" Then
                    ' The employer INAIL cost goes on the side opposite the payable rows (depositi
                    ' for Debito, prelievi otherwise), so it offsets the employer share included
                    ' in the INAIL payable.
                    rrcd4.Fields("eurodepositi").Value = INAILD
                Else
                    rrcd4.Fields("europrelievi").Value = INAILD
                End If
                If rrcd4.Fields("europrelievi").Value < 0 Then
                    rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * -1
                    rrcd4.Fields("europrelievi").Value = 0
                End If

                If rrcd4.Fields("eurodepositi").Value < 0 Then
                    rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * -1
                    rrcd4.Fields("eurodepositi").Value = 0
                End If
                rrcd4.Fields("IdValuta").Value = C_Valuta
                rrcd4.Fields("idsede").Value = Id_SedeGlobale
                rrcd4.Fields("numerotransazione").Value = iii
                rrcd4.Fields("idprogettorendiconto").Value = C_ProgettoRendiconto
                rrcd4.Fields("idprogettoadmin").Value = 0
                If F_UsaBadge(rrcd4.Fields("idconto").Value) = True Then rrcd4.Fields("Badge").Value = F_Badge(C_Contatto)

                rrcd4.Fields("DValuta").Value = 0
                rrcd4.Fields("AValuta").Value = 0
                If rrcd4.Fields("IdValuta").Value = 1001 Then
                    rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
                    rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
                End If
                rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
                rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0
                rrcd4.Update()

DIp1:
                If INPSD = 0 Then GoTo ONERIP1

                ' Employer INPS cost, charged whole to the account from FF_InpsE and placed on the
                ' same side as the INAIL cost row above.
                rrcd4.AddNew()
                rrcd4.Fields("idsedecompetenza").Value = C_SedeCompetenza
                rrcd4.Fields("idsedeamm").Value = C_SedeAmm
                rrcd4.Fields("dataTransazione").Value = Databusta.Text
                rrcd4.Fields("dataFattura").Value = Databusta.Text
                St = "INPS  " & collaboratore & "  " & DataReport.Text
                If Len(St) < 61 Then
                    rrcd4.Fields("Description").Value = St
                Else
                    rrcd4.Fields("Description").Value = Mid(St, 1, 60)
                End If

                rrcd4.Fields("Ref_Nr").Value = ""
                If IsDBNull(NrPr.Text) = False Then rrcd4.Fields("NrPr").Value = NrPr.Text
                rrcd4.Fields("idconto").Value = FF_InpsE(C_Contatto)

                conto1 = CDbl(rrcd4.Fields("idconto").Value)
                rrcd4.Fields("IdGruppo").Value = Funzioni_base.Conto_Collegato(conto1)
                rrcd4.Fields("idprogetto").Value = Funzioni_base.Progetto_Collegato(conto1)
                rrcd4.Fields("idContatto").Value = 0
                rrcd4.Fields("DataReport").Value = DataReport.Text
                rrcd4.Fields("importodepositi").Value = 0
                rrcd4.Fields("importoprelievi").Value = 0
                rrcd4.Fields("eurodepositi").Value = 0
                rrcd4.Fields("europrelievi").Value = 0

                If Combo1.Text = "Debito" Then
                    rrcd4.Fields("eurodepositi").Value = INPSD
                Else
                    rrcd4.Fields("europrelievi").Value = INPSD
                End If
                If rrcd4.Fields("europrelievi").Value < 0 Then
                    rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * -1
                    rrcd4.Fields("europrelievi").Value = 0
                End If

                If rrcd4.Fields("eurodepositi").Value < 0 Then
                    rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * -1
                    rrcd4.Fields("eurodepositi").Value = 0
                End If
                rrcd4.Fields("IdValuta").Value = C_Valuta
                rrcd4.Fields("idsede").Value = Id_SedeGlobale
                rrcd4.Fields("numerotransazione").Value = iii
                rrcd4.Fields("idprogettorendiconto").Value = C_ProgettoRendiconto
                rrcd4.Fields("idprogettoadmin").Value = 0
                If F_UsaBadge(rrcd4.Fields("idconto").Value) = True Then rrcd4.Fields("Badge").Value = F_Badge(C_Contatto)

                rrcd4.Fields("DValuta").Value = 0
                rrcd4.Fields("AValuta").Value = 0
                If rrcd4.Fields("IdValuta").Value = 1001 Then
                    rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
                    rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
                End If
                rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
                rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0
                rrcd4.Update()
ONERIP1:

                If AltriFondiD = 0 Then GoTo IRPEF1

                ' Employer other-fund cost, on the account from FF_IdAltriFondiE. Its description
                ' reads "Altri Fondi" with a space, while the payable row and the split rows write
                ' "AltriFondi".
                rrcd4.AddNew()
                rrcd4.Fields("idsedecompetenza").Value = C_SedeCompetenza
                rrcd4.Fields("idsedeamm").Value = C_SedeAmm
                rrcd4.Fields("dataTransazione").Value = Databusta.Text
                rrcd4.Fields("dataFattura").Value = Databusta.Text
                St = "Altri Fondi  " & collaboratore & "  " & DataReport.Text
                If Len(St) < 61 Then
                    rrcd4.Fields("Description").Value = St
                Else
                    rrcd4.Fields("Description").Value = Mid(St, 1, 60)
                End If

                rrcd4.Fields("Ref_Nr").Value = ""
                If IsDBNull(NrPr.Text) = False Then rrcd4.Fields("NrPr").Value = NrPr.Text
                rrcd4.Fields("idconto").Value = FF_IdAltriFondiE(C_Contatto)

                conto1 = CDbl(rrcd4.Fields("idconto").Value)
                rrcd4.Fields("IdGruppo").Value = Funzioni_base.Conto_Collegato(conto1)
                rrcd4.Fields("idprogetto").Value = Funzioni_base.Progetto_Collegato(conto1)
                rrcd4.Fields("idContatto").Value = 0
                rrcd4.Fields("DataReport").Value = DataReport.Text
                rrcd4.Fields("importodepositi").Value = 0
                rrcd4.Fields("importoprelievi").Value = 0
                rrcd4.Fields("eurodepositi").Value = 0
                rrcd4.Fields("europrelievi").Value = 0

                If Combo1.Text = "Debito" Then
                    rrcd4.Fields("eurodepositi").Value = AltriFondiD
                Else
                    rrcd4.Fields("europrelievi").Value = AltriFondiD
                End If
                If rrcd4.Fields("europrelievi").Value < 0 Then
                    rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * -1
                    rrcd4.Fields("europrelievi").Value = 0
                End If

                If rrcd4.Fields("eurodepositi").Value < 0 Then
                    rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * -1
                    rrcd4.Fields("eurodepositi").Value = 0
                End If
                rrcd4.Fields("IdValuta").Value = C_Valuta
                rrcd4.Fields("idsede").Value = Id_SedeGlobale
                rrcd4.Fields("numerotransazione").Value = iii
                rrcd4.Fields("idprogettorendiconto").Value = C_ProgettoRendiconto
                rrcd4.Fields("idprogettoadmin").Value = 0
                If F_UsaBadge(rrcd4.Fields("idconto").Value) = True Then rrcd4.Fields("Badge").Value = F_Badge(C_Contatto)

                rrcd4.Fields("DValuta").Value = 0
                rrcd4.Fields("AValuta").Value = 0
                If rrcd4.Fields("IdValuta").Value = 1001 Then
                    rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
                    rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
                End If
                rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
                rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0
                rrcd4.Update()
IRPEF1:

            Else
                ' Reads every row of the working table Tabella_Buste, with no filter. Each row
                ' holds one project's part of gross pay in eurodepositi. After the header is
                ' written, the same table is stamped with the payslip id, copied to BusteDettaglio
                ' and emptied.
                VariabiliComuni.sql = "SELECT T.IdBustaPaga, "
                VariabiliComuni.sql = VariabiliComuni.sql + vbCrLf & " T.idprogetto, "
                VariabiliComuni.sql = VariabiliComuni.sql + vbCrLf & " T.idconto, "
                VariabiliComuni.sql = VariabiliComuni.sql + vbCrLf & " T.PercentualeProgetto,"
                VariabiliComuni.sql = VariabiliComuni.sql + vbCrLf & " T.eurodepositi, "
                VariabiliComuni.sql = VariabiliComuni.sql + vbCrLf & " T.description, "
                VariabiliComuni.sql = VariabiliComuni.sql + vbCrLf & " T.Ref_Nr, "
                VariabiliComuni.sql = VariabiliComuni.sql + vbCrLf & " T.IDConto1,"
                VariabiliComuni.sql = VariabiliComuni.sql + vbCrLf & " T.idautonumber"
                VariabiliComuni.sql = VariabiliComuni.sql + vbCrLf & " ,T.idprogettoadmin "
                VariabiliComuni.sql = VariabiliComuni.sql + vbCrLf & " FROM " & VariabiliComuni.Tabella_Buste & " AS T "



                rrcd0.Open(VariabiliComuni.sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

                On Error Resume Next
                ' Each pass posts the row's gross cost and then its share of employer INAIL, INPS
                ' and other funds. That makes at most four ledger rows per project row, each of
                ' them skippable.
                Do While rrcd0.EOF = False
                    ' A row without a numeric amount is not posted and does not add to
                    ' SomTotpercarr. percarr keeps its earlier value for the charges that follow.
                    If IsNumeric(rrcd0.Fields("eurodepositi").Value) = False Or IsNothing.IsNt(rrcd0.Fields("eurodepositi").Value) = True Then GoTo Stipendi101
                    If IsNothing.IsNt(rrcd0.Fields("eurodepositi").Value) = True Then GoTo Stipendi101

                    ' Share of gross pay carried by this project row, as a percentage. Example: a
                    ' row of 600.00 out of a gross of 2000.00 gives 30. This share drives the
                    ' employer INAIL, INPS and other-fund splits that follow.
                    percarr = (rrcd0.Fields("eurodepositi").Value * 100) / (Emolumentolordo)

                    ' Gross cost row for this project, on the account stored in the row and on the
                    ' side opposite net pay.
                    rrcd4.AddNew()
                    rrcd4.Fields("idsedecompetenza").Value = C_SedeCompetenza
                    rrcd4.Fields("idsedeamm").Value = C_SedeAmm
                    rrcd4.Fields("dataTransazione").Value = Databusta.Text
                    rrcd4.Fields("dataFattura").Value = Databusta.Text
                    ' The row's own description is kept. When it is empty, the text is
                    ' "Emolumento" plus the DataCombo1 text, without the 60-character cut used on
                    ' the other rows.
                    If IsNothing.IsNt(rrcd0.Fields("Description").Value) = False Then
                        rrcd4.Fields("Description").Value = rrcd0.Fields("Description").Value
                    Else
                        rrcd4.Fields("Description").Value = "Emolumento " + DataCombo1.Text
                    End If

                    ' Ref_Nr comes from the project row, while every other row in this method
                    ' writes it empty.
                    rrcd4.Fields("Ref_Nr").Value = rrcd0.Fields("Ref_Nr").Value
                    If IsDBNull(NrPr.Text) = False Then rrcd4.Fields("NrPr").Value = NrPr.Text
                    rrcd4.Fields("idconto").Value = rrcd0.Fields("idconto").Value

                    conto1 = CDbl(rrcd4.Fields("idconto").Value)
                    rrcd4.Fields("IdGruppo").Value = Funzioni_base.Conto_Collegato(conto1)
                    rrcd4.Fields("idprogetto").Value = Funzioni_base.Progetto_Collegato(conto1)
                    rrcd4.Fields("idContatto").Value = 0
                    ' The contact is set only when F_Anagrafica is true for the account. Other
                    ' accounts keep idContatto 0.
                    If Funzioni_leggi_conto_fornitori.F_Anagrafica(conto1) = True Then

                        rrcd4.Fields("idContatto").Value = C_Contatto
                    End If
                    rrcd4.Fields("DataReport").Value = DataReport.Text
                    rrcd4.Fields("importodepositi").Value = 0
                    rrcd4.Fields("importoprelievi").Value = 0
                    rrcd4.Fields("eurodepositi").Value = 0
                    rrcd4.Fields("europrelievi").Value = 0

                    If Combo1.Text = "Debito" Then
                        rrcd4.Fields("eurodepositi").Value = rrcd0.Fields("eurodepositi").Value
                    Else
                        rrcd4.Fields("europrelievi").Value = rrcd0.Fields("eurodepositi").Value
                    End If
                    If rrcd4.Fields("europrelievi").Value < 0 Then
                        rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * -1
                        rrcd4.Fields("europrelievi").Value = 0
                    End If

                    If rrcd4.Fields("eurodepositi").Value < 0 Then
                        rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * -1
                        rrcd4.Fields("eurodepositi").Value = 0
                    End If
                    rrcd4.Fields("IdValuta").Value = C_Valuta
                    rrcd4.Fields("idsede").Value = Id_SedeGlobale
                    rrcd4.Fields("numerotransazione").Value = iii
                    ' This row is reported under its own project, while the charge rows below use
                    ' C_ProgettoRendiconto.
                    rrcd4.Fields("idprogettorendiconto").Value = rrcd0.Fields("idprogetto").Value
                    rrcd4.Fields("idprogettoadmin").Value = 0
                    If F_UsaBadge(rrcd4.Fields("idconto").Value) = True Then rrcd4.Fields("Badge").Value = F_Badge(C_Contatto)

                    rrcd4.Fields("DValuta").Value = 0
                    rrcd4.Fields("AValuta").Value = 0
                    If rrcd4.Fields("IdValuta").Value = 1001 Then
                        rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
                        rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
                    End If
                    rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
                    rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0
                    rrcd4.Update()
                    ' SomTotpercarr grows only when a gross row is posted. Rounding to two
                    ' decimals snaps it to exactly 100 when the shares add to 100 apart from
                    ' floating-point error. Example: three rows of 1000.00 out of 3000.00 sum to
                    ' about 99.9999999 and become 100, which switches on the remainder rule in the
                    ' charge blocks.
                    SomTotpercarr = SomTotpercarr + percarr
                    If Math.Round(SomTotpercarr, 2) = 100 Then SomTotpercarr = 100

Stipendi101:
                    ' When IsNothing.IsNt reports percarr as empty, the full charge (100 percent)
                    ' goes to this row. The INPS and other-fund blocks apply the same rule.
                    If IsNothing.IsNt(percarr) = True Then percarr = 100

                    ' The INAIL share is skipped when IsNothing.IsNt reports INAILD times percarr
                    ' as empty. The jump lands on the INPS block, not on the next project row.
                    If IsNothing.IsNt(INAILD * percarr) = True Then GoTo DIp2

                    ' Employer INAIL share for this project row.
                    rrcd4.AddNew()
                    rrcd4.Fields("idsedecompetenza").Value = C_SedeCompetenza
                    rrcd4.Fields("idsedeamm").Value = C_SedeAmm
                    rrcd4.Fields("dataTransazione").Value = Databusta.Text
                    rrcd4.Fields("dataFattura").Value = Databusta.Text
                    St = "INAIL " & collaboratore & "  " & DataReport.Text
                    If Len(St) < 61 Then
                        rrcd4.Fields("Description").Value = St
                    Else
                        rrcd4.Fields("Description").Value = Mid(St, 1, 60)
                    End If

                    rrcd4.Fields("Ref_Nr").Value = ""
                    If IsDBNull(NrPr.Text) = False Then rrcd4.Fields("NrPr").Value = NrPr.Text
                    ' For project 10000001 the cost goes to the contact's own INAIL cost account.
                    ' For any other project it is charged to this row's account, with the group
                    ' taken from FF_GInailE.
                    If C_ProgettoRendiconto = 10000001 Then
                        rrcd4.Fields("idconto").Value = FF_InailE(C_Contatto)
                        conto1 = CDbl(rrcd4.Fields("idconto").Value)
                        rrcd4.Fields("IdGruppo").Value = Funzioni_base.Conto_Collegato(conto1)
                        rrcd4.Fields("idprogetto").Value = Funzioni_base.Progetto_Collegato(conto1)
                        rrcd4.Fields("idContatto").Value = 0
                    Else
                        rrcd4.Fields("idconto").Value = rrcd0.Fields("idconto").Value
                        rrcd4.Fields("IdGruppo").Value = FF_GInailE(C_Contatto)
                    End If
                    ' Project and contact are set again from the final account, whichever branch
                    ' ran above. The row therefore always carries the account's linked project and
                    ' contact 0.
                    conto1 = CDbl(rrcd4.Fields("idconto").Value)
                    rrcd4.Fields("idprogetto").Value = Funzioni_base.Progetto_Collegato(conto1)
                    rrcd4.Fields("idContatto").Value = 0
                    rrcd4.Fields("DataReport").Value = DataReport.Text
                    rrcd4.Fields("importodepositi").Value = 0
                    rrcd4.Fields("importoprelievi").Value = 0
                    rrcd4.Fields("eurodepositi").Value = 0
                    rrcd4.Fields("europrelievi").Value = 0
                    ' Employer INAIL share for this row, rounded to 2 decimals.
                    arr = (FormatNumber((INAILD * percarr) / 100, 2))
                    ' SomTotpercarr already includes this row (it is added before the charges), so
                    ' once the shares reach 100, taken to two decimals, the last row takes INAILD
                    ' minus what earlier rows got, and the parts add up to INAILD. Example: INAILD
                    ' 10.01 split 30/30/40 gives 3.00, 3.00, then 10.01 - 6.00 = 4.01 instead of
                    ' 4.00. If the shares never reach 100, every row keeps its own rounded share.
                    If SomTotpercarr = 100 Then arr = INAILD - arr1
                    If Combo1.Text = "Debito" Then
                        rrcd4.Fields("eurodepositi").Value = arr
                    Else
                        rrcd4.Fields("europrelievi").Value = arr
                    End If
                    If rrcd4.Fields("europrelievi").Value < 0 Then
                        rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * -1
                        rrcd4.Fields("europrelievi").Value = 0
                    End If
                    If rrcd4.Fields("eurodepositi").Value < 0 Then
                        rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * -1
                        rrcd4.Fields("eurodepositi").Value = 0
                    End If
                    ' Running total of the INAIL already split, used by the remainder rule above.
                    arr1 = arr1 + arr
                    rrcd4.Fields("IdValuta").Value = C_Valuta
                    rrcd4.Fields("idsede").Value = Id_SedeGlobale
                    rrcd4.Fields("numerotransazione").Value = iii
                    rrcd4.Fields("idprogettorendiconto").Value = C_ProgettoRendiconto
                    rrcd4.Fields("idprogettoadmin").Value = 0
                    If F_UsaBadge(rrcd4.Fields("idconto").Value) = True Then rrcd4.Fields("Badge").Value = F_Badge(C_Contatto)
                    rrcd4.Fields("DValuta").Value = 0
                    rrcd4.Fields("AValuta").Value = 0
                    If rrcd4.Fields("IdValuta").Value = 1001 Then
                        rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
                        rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
                    End If
                    rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
                    rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0
                    rrcd4.Update()
DIp2:

                    ' percarr is not changed between the charge blocks, so this check gives the
                    ' same result as the one before the INAIL share.
                    If IsNothing.IsNt(percarr) = True Then percarr = 100

                    If IsNothing.IsNt(INPSD * percarr) = True Then GoTo ONERIDIP

                    ' Employer INPS share for this project row.
                    rrcd4.AddNew()
                    rrcd4.Fields("idsedecompetenza").Value = C_SedeCompetenza
                    rrcd4.Fields("idsedeamm").Value = C_SedeAmm
                    rrcd4.Fields("dataTransazione").Value = Databusta.Text
                    rrcd4.Fields("dataFattura").Value = Databusta.Text
                    St = "INPS  " & collaboratore & "  " & DataReport.Text
                    If Len(St) < 61 Then
                        rrcd4.Fields("Description").Value = St
                    Else
                        rrcd4.Fields("Description").Value = Mid(St, 1, 60)
                    End If

                    rrcd4.Fields("Ref_Nr").Value = ""
                    If IsDBNull(NrPr.Text) = False Then rrcd4.Fields("NrPr").Value = NrPr.Text
                    ' Same account choice as for the INAIL share: FF_InpsE for project 10000001,
                    ' otherwise the row's own account with the group from FF_GInpsE.
                    If C_ProgettoRendiconto = 10000001 Then
                        rrcd4.Fields("idconto").Value = FF_InpsE(C_Contatto)
                        conto1 = CDbl(rrcd4.Fields("idconto").Value)
                        rrcd4.Fields("IdGruppo").Value = Funzioni_base.Conto_Collegato(conto1)
                        rrcd4.Fields("idprogetto").Value = Funzioni_base.Progetto_Collegato(conto1)
                    Else
                        rrcd4.Fields("idconto").Value = rrcd0.Fields("idconto").Value
                        rrcd4.Fields("IdGruppo").Value = FF_GInpsE(C_Contatto)
                    End If
                    ' After either branch, the contact is cleared and the project is reset from
                    ' the final account, as in the INAIL block.
                    rrcd4.Fields("idContatto").Value = 0
                    conto1 = CDbl(rrcd4.Fields("idconto").Value)
                    rrcd4.Fields("idprogetto").Value = Funzioni_base.Progetto_Collegato(conto1)
                    rrcd4.Fields("DataReport").Value = DataReport.Text
                    rrcd4.Fields("importodepositi").Value = 0
                    rrcd4.Fields("importoprelievi").Value = 0
                    rrcd4.Fields("eurodepositi").Value = 0
                    rrcd4.Fields("europrelievi").Value = 0
                    ' FormatNumber yields text rounded to two decimals, which the assignment turns
                    ' back into a Double under the current culture. Example: INPSD 250.00 at 30
                    ' percent gives 75.00.
                    arrInps = (FormatNumber((INPSD * percarr) / 100, 2))
                    ' Same remainder rule as for INAIL. Once SomTotpercarr is exactly 100, this
                    ' row takes INPSD minus the INPS already split, so the parts add up to INPSD.
                    If SomTotpercarr = 100 Then arrInps = INPSD - somtotinps
                    If Combo1.Text = "Debito" Then
                        rrcd4.Fields("eurodepositi").Value = arrInps
                    Else
                        rrcd4.Fields("europrelievi").Value = arrInps
                    End If
                    If rrcd4.Fields("europrelievi").Value < 0 Then
                        rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * -1
                        rrcd4.Fields("europrelievi").Value = 0
                    End If
                    If rrcd4.Fields("eurodepositi").Value < 0 Then
                        rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * -1
                        rrcd4.Fields("eurodepositi").Value = 0
                    End If
                    ' Running total of the INPS already split. The remainder rule reads it once
                    ' SomTotpercarr reaches 100.
                    somtotinps = somtotinps + arrInps
                    rrcd4.Fields("IdValuta").Value = C_Valuta
                    rrcd4.Fields("idsede").Value = Id_SedeGlobale
                    rrcd4.Fields("numerotransazione").Value = iii
                    rrcd4.Fields("idprogettorendiconto").Value = C_ProgettoRendiconto
                    rrcd4.Fields("idprogettoadmin").Value = 0
                    If F_UsaBadge(rrcd4.Fields("idconto").Value) = True Then rrcd4.Fields("Badge").Value = F_Badge(C_Contatto)
                    rrcd4.Fields("DValuta").Value = 0
                    rrcd4.Fields("AValuta").Value = 0
                    If rrcd4.Fields("IdValuta").Value = 1001 Then
                        rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
                        rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
                    End If
                    rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
                    rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0
                    rrcd4.Update()
ONERIDIP:
                    If IsNothing.IsNt(percarr) = True Then percarr = 100

                    ' When IsNothing.IsNt reports the other-fund product as empty, the jump to Ir
                    ' moves straight on to the next project row.
                    If IsNothing.IsNt(AltriFondiD * percarr) = True Then GoTo Ir

                    ' Employer other-fund share for this project row.
                    rrcd4.AddNew()
                    rrcd4.Fields("idsedecompetenza").Value = C_SedeCompetenza
                    rrcd4.Fields("idsedeamm").Value = C_SedeAmm
                    rrcd4.Fields("dataTransazione").Value = Databusta.Text
                    rrcd4.Fields("dataFattura").Value = Databusta.Text
                    St = "AltriFondi  " & collaboratore & "  " & DataReport.Text
                    If Len(St) < 61 Then
                        rrcd4.Fields("Description").Value = St
                    Else
                        rrcd4.Fields("Description").Value = Mid(St, 1, 60)

                    End If

                    rrcd4.Fields("Ref_Nr").Value = ""
                    If IsDBNull(NrPr.Text) = False Then rrcd4.Fields("NrPr").Value = NrPr.Text
                    ' For project 10000001, the account is the contact's FF_IdAltriFondiE account.
                    ' For any other project, the row's own account is charged.
                    If C_ProgettoRendiconto = 10000001 Then
                        rrcd4.Fields("idconto").Value = FF_IdAltriFondiE(C_Contatto)
                        conto1 = CDbl(rrcd4.Fields("idconto").Value)
                        rrcd4.Fields("IdGruppo").Value = Funzioni_base.Conto_Collegato(conto1)
                    Else
                        rrcd4.Fields("idconto").Value = rrcd0.Fields("idconto").Value
                        ' The account comes from the row, but the group is the one linked to the
                        ' contact's other-funds cost account.
                        conto1 = FF_IdAltriFondiE(C_Contatto)
                        rrcd4.Fields("IdGruppo").Value = Funzioni_base.Conto_Collegato(conto1)
                    End If
                    rrcd4.Fields("idContatto").Value = 0
                    conto1 = CDbl(rrcd4.Fields("idconto").Value)
                    rrcd4.Fields("idprogetto").Value = Funzioni_base.Progetto_Collegato(conto1)
                    rrcd4.Fields("DataReport").Value = DataReport.Text
                    rrcd4.Fields("importodepositi").Value = 0
                    rrcd4.Fields("importoprelievi").Value = 0
                    rrcd4.Fields("eurodepositi").Value = 0
                    rrcd4.Fields("europrelievi").Value = 0
                    ' Example: AltriFondiD 40.00 at 30 percent gives 12.00.
                    arrAltriFondi = (FormatNumber((AltriFondiD * percarr) / 100, 2))
                    ' Same remainder rule applied to the employer's other funds, using
                    ' somtotaltrifondi as the running total.
                    If SomTotpercarr = 100 Then arrAltriFondi = AltriFondiD - somtotaltrifondi
                    If Combo1.Text = "Debito" Then
                        rrcd4.Fields("eurodepositi").Value = arrAltriFondi
                    Else
                        rrcd4.Fields("europrelievi").Value = arrAltriFondi
                    End If
                    If rrcd4.Fields("europrelievi").Value < 0 Then
                        rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * -1
                        rrcd4.Fields("europrelievi").Value = 0
                    End If
                    If rrcd4.Fields("eurodepositi").Value < 0 Then
                        rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * -1
                        rrcd4.Fields("eurodepositi").Value = 0
                    End If
                    ' Running total of the employer other funds already split, read by the
                    ' remainder rule above.
                    somtotaltrifondi = somtotaltrifondi + arrAltriFondi
                    rrcd4.Fields("IdValuta").Value = C_Valuta
                    rrcd4.Fields("idsede").Value = Id_SedeGlobale
                    rrcd4.Fields("numerotransazione").Value = iii
                    rrcd4.Fields("idprogettorendiconto").Value = C_ProgettoRendiconto
                    rrcd4.Fields("idprogettoadmin").Value = 0
                    If F_UsaBadge(rrcd4.Fields("idconto").Value) = True Then rrcd4.Fields("Badge").Value = F_Badge(C_Contatto)
                    rrcd4.Fields("DValuta").Value = 0
                    rrcd4.Fields("AValuta").Value = 0
                    If rrcd4.Fields("IdValuta").Value = 1001 Then
                        rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
                        rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
                    End If
                    rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
                    rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0
                    rrcd4.Update()
Ir:
                    ' Every path through the loop body reaches MoveNext, including each skip to
                    ' Ir, so each project row is visited once.
                    rrcd0.MoveNext()
                Loop

                ' rrcd0 is closed before the header step and is not used again in this method.
                rrcd0.Close()
            End If
            ' The rounding difference is posted under the same transaction number before the
            ' ledger recordset is closed.
            If IsNothing.IsNt(scost) = False Then
                ' The rounding difference is passed as a Decimal together with the transaction
                ' number, and scost is then set back from arrot.
                arrot = CDec(scost)
                Registra_arrotondamento(arrot, iii)
                scost = CDbl(arrot)
            End If
            rrcd4.Close()
            ' The form shows the transaction number just posted.
            Me.NumeroTransazione.Text = iii
            ' Both follow-up updates take the same transaction number and local sede as the rows
            ' just written, and they run after rrcd4 has been closed.
            CreaViewes_14.P_AggiornaLoco(iii, Id_SedeGlobale)
            P_AggiornaNrPr(iii, Id_SedeGlobale)

            '''''''AGGIORNAMENTO BUSTA PAGATESTA'''''''''''''

            On Error GoTo L2

            ' The header is keyed by transaction number and local sede. An existing header is
            ' updated, otherwise a new one is added, so posting the same transaction twice does
            ' not add a second header. An error opening it jumps to L2, which resumes at L1 and
            ' skips the header and detail steps.
            VariabiliComuni.sql = "Select * from BusteTesta where NumeroTransazione=" & iii & " and idsedelocale = " & Id_SedeGlobale
            ' The lookup key is the same pair written back into numerotransazione and idsedelocale
            ' below, so a later run with the same iii finds this header.
            rrcd5.Open(VariabiliComuni.sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            ' Only the Open above runs under the L2 handler. From here on, a failing assignment is
            ' skipped again and the header step continues.
            On Error Resume Next

            If rrcd5.EOF = True Then
                rrcd5.AddNew()

            End If

            ' Header amounts are written as the text of the boxes, while the ledger rows used the
            ' CDbl values read at the top.
            rrcd5.Fields("Acconti").Value = Me.Acconti.Text
            rrcd5.Fields("AltreTrattenute").Value = Me.AltreTrattenute.Text
            ' ConguaglioIrpef, DetrazioneIrpef, IrpefLorda and the regional and municipal
            ' additions are always stored as 0. Of the IRPEF figures, only IrpefNetta comes from
            ' the form.
            rrcd5.Fields("ConguaglioIrpef").Value = 0
            rrcd5.Fields("databusta").Value = Databusta.Text
            ' DataReport is stored only when it parses as a date; otherwise the field keeps
            ' whatever value it already held.
            If IsDate(DataReport.Text) Then rrcd5.Fields("DataReport").Value = DataReport.Text
            ' Both Debito_Credito fields take the side chosen in Combo1, the same choice that set
            ' every ledger row.
            rrcd5.Fields("Debito_Credito").Value = Combo1.Text
            rrcd5.Fields("Debito_CreditoConguaglio").Value = Combo1.Text
            rrcd5.Fields("DetrazioneIrpef").Value = 0
            rrcd5.Fields("idContatto").Value = C_Contatto
            rrcd5.Fields("Donazione").Value = Donazione
            ' The header's project is C_ProgettoRendiconto, the same reporting project written on
            ' the fixed ledger rows and the charge rows.
            rrcd5.Fields("idprogetto").Value = C_ProgettoRendiconto
            ' The header's idsede is the sede of competence, while the ledger rows put
            ' Id_SedeGlobale in idsede and keep the competence sede in idsedecompetenza.
            rrcd5.Fields("idsede").Value = C_SedeCompetenza
            rrcd5.Fields("IdValuta").Value = C_Valuta
            ' The header stores the whole employer and employee amounts, not the per-project parts
            ' posted above.
            rrcd5.Fields("InailDatore").Value = INAILD
            rrcd5.Fields("InailDipendente").Value = INAILDIP
            ' OneriOng0 holds the employer's other funds and Oneri0 the employee's.
            rrcd5.Fields("OneriOng0").Value = AltriFondiD
            rrcd5.Fields("Oneri0").Value = AltriFondi
            rrcd5.Fields("InpsDatore").Value = INPSD
            rrcd5.Fields("InpsDipendente").Value = INPSDIP
            rrcd5.Fields("IrpefLorda").Value = 0
            rrcd5.Fields("NettoInBusta").Value = Me.NettoInBusta.Text
            rrcd5.Fields("IrpefNetta").Value = Me.IrpefNetta.Text
            rrcd5.Fields("AddRegionale").Value = 0
            rrcd5.Fields("AddComunale").Value = 0
            rrcd5.Fields("ImponibileInps").Value = Me.ImponibileInps.Text
            rrcd5.Fields("ImponibileInail").Value = Me.ImponibileInail.Text
            rrcd5.Fields("AlInps").Value = Me.AlInps.Text
            rrcd5.Fields("AlInail").Value = Me.AlInail.Text
            ' Both rounding values are stored as typed. The ledger received only their difference,
            ' as scost.
            rrcd5.Fields("ArrPrecedente").Value = Me.ArrPrecedente.Text
            rrcd5.Fields("ArrAttuale").Value = Me.ArrAttuale.Text
            rrcd5.Fields("idsedeamm").Value = C_SedeAmm
            ' A new header gets AccontiPagamenti 0 instead of null. The update below does the same
            ' for any header that is still null.
            If IsNothing.IsNt(rrcd5.Fields("AccontiPagamenti").Value) = True Then rrcd5.Fields("AccontiPagamenti").Value = 0
            rrcd5.Fields("idsedelocale").Value = Id_SedeGlobale
            rrcd5.Fields("numerotransazione").Value = iii
            ' The first Update writes the header, and IdBusta is then read from the saved record.
            ' When IdBusta is null, memorizzaId stays 0 and is filled below.
            rrcd5.Update()
            memorizzaId = 0
            If IsDBNull(rrcd5.Fields("IdBusta").Value) = False Then memorizzaId = rrcd5.Fields("IdBusta").Value

            rrcd5.Update()
            rrcd5.Close()
            VariabiliComuni.sql = "update bustetesta set AccontiPagamenti=0 where AccontiPagamenti is null "
            EseguiSqlComm(VariabiliComuni.sql)
            ' If the header still has no IdBusta, one is taken from GiveIdBusteT and written back
            ' using the same transaction and sede key.
            If IsNothing.IsNt(memorizzaId) = True Then
                memorizzaId = GiveIdBusteT()
                ' The NumeroTransazione and idsedelocale pair identifies the header just written.
                VariabiliComuni.sql = "update bustetesta set idbusta= " & memorizzaId & " where NumeroTransazione = " & iii & " And idsedelocale = " & Id_SedeGlobale
                EseguiSqlComm(VariabiliComuni.sql)
            End If
            ' Every row in Tabella_Buste is stamped with this payslip's id before being copied
            ' into BusteDettaglio.
            VariabiliComuni.sql = "Update " & Tabella_Buste & " Set IdBustaPaga=" & memorizzaId
            ' With no WHERE clause, every row of the working table receives this payslip's id.
            cn.Execute(VariabiliComuni.sql)

            VariabiliComuni.sql = "Select * FROM " & Tabella_Buste
            ' Reread after the stamp. The copy below sets IdBusta from memorizzaId directly, not
            ' from the row.
            rrcd10.Open(VariabiliComuni.sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            ' With no detail rows, the copy and MemorizzaIrpef are skipped, but the temporary
            ' tables are still cleared at L1.
            If rrcd10.EOF Then GoTo L1
            On Error Resume Next
            ' Opened only to append rows; no existing row of BusteDettaglio is read.
            VariabiliComuni.sql = "Select * from BusteDettaglio"
            rrcd14.Open(VariabiliComuni.sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

            ' Copies each working row into BusteDettaglio under this payslip's id, taking
            ' DataReport from the form rather than from the row.
            Do Until rrcd10.EOF
                rrcd14.AddNew()
                rrcd14.Fields("DataReport").Value = DataReport.Text
                rrcd14.Fields("Description").Value = rrcd10.Fields("Description").Value
                rrcd14.Fields("eurodepositi").Value = rrcd10.Fields("eurodepositi").Value
                rrcd14.Fields("europrelievi").Value = rrcd10.Fields("europrelievi").Value
                rrcd14.Fields("IdBusta").Value = memorizzaId
                rrcd14.Fields("idconto").Value = rrcd10.Fields("idconto").Value
                rrcd14.Fields("idconto1").Value = rrcd10.Fields("idconto1").Value
                rrcd14.Fields("idprogetto").Value = rrcd10.Fields("idprogetto").Value
                rrcd14.Fields("importodepositi").Value = rrcd10.Fields("importodepositi").Value
                rrcd14.Fields("importoprelievi").Value = rrcd10.Fields("importoprelievi").Value
                ' The project percentage is recomputed from the row's amount over gross pay rather
                ' than copied from PercentualeProgetto. Example: 600.00 out of 2000.00 stores 30.
                rrcd14.Fields("percentualeprogetto").Value = rrcd10.Fields("eurodepositi").Value * 100 / Emolumentolordo
                rrcd14.Fields("Ref_Nr").Value = rrcd10.Fields("Ref_Nr").Value
                rrcd14.Fields("idprogettoadmin").Value = rrcd10.Fields("idprogettoadmin").Value
                rrcd14.Update()
                rrcd10.MoveNext()
            Loop

            rrcd14.Update()
            rrcd14.Close()
            ' Runs only when detail rows were copied, and before L1 empties the working tables.
            MemorizzaIrpef()
L1:
            ' Runs both on the normal path and after an error routed through L2, so the temporary
            ' tables are emptied either way.
            cn.Execute("delete  from BusteTesta" & NomePc)
            ' Tabella_Buste is emptied after its rows have been posted and copied, so the next
            ' payslip starts from an empty table.
            cn.Execute("delete  from " & Tabella_Buste)
            ' memorizzaId is reset so this payslip's id is not carried into the next call.
            memorizzaId = 0
            On Error Resume Next
            ' Runs under On Error Resume Next, so an error raised inside Close_rrcd is skipped
            ' here.
            Close_rrcd()

        End If

        ' Keeps the normal path from falling into the L2 handler.
        Exit Sub
L2:
        ' Clears the error and continues with the cleanup at L1.
        Resume L1
    End Sub

End Class
