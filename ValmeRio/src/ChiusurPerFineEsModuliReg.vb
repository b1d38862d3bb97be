' Posts a closing pair of ledger rows for one balance. DGAChiudiSaldi reads the amounts from the
' module fields Euro, Importo and DValuta and the account from CP_Conto. It gets a new transaction
' number and appends two rows under it to rrcd4: one on CP_Conto and one on the current rrcd0
' account, with the amounts on opposite sides. Site, badge and contact come from the current rrcd0
' row, and the date and description come from the ChiusurPerFineEs form. rrcd4 is closed on both
' the early exit and the normal path.
Partial Module ChiusurPerFineEsModuliReg
    Private iii As Double
    ''' <summary>
    ''' Shared fields set by the caller before DGAChiudiSaldi runs; of these the method reads Euro,
    ''' Importo, DValuta and CP_Conto, and writes N_Trans1 and N_Trans2.
    ''' </summary>
    Public Euro As Double, Importo As Double, DValuta As Double, N_Trans1 As Double, N_Trans2 As Double, CP_Conto As Double, EuroInviatiC_Trasf As Double, EuroGiratiC_Trasf As Double, EuroDaGirareC_TRasf As Double, EuroRicevutiC_Trasf As Double, N_regI As Integer, N_RegF As Integer, C_DifferenzeCambio As Integer, C_ContoRiscP As Double, N_TransRR1 As Double, N_TransRR2 As Double, ValutaDaGirareC_Trasf As Double, NrInizio As Double, NrFine As Double, C_contattoRR As Double
    ''' <summary>
    ''' InizioCa and FineCa are ByRef so the caller gets back the range of transaction numbers it
    ''' has posted; rrcd4 must be open and rrcd0 positioned on the source row.
    ''' </summary>
    Public Sub DGAChiudiSaldi(ByRef C_Progetto As Double, ByRef C_Sede As Double, ByRef C_SedeAmm As Double, ByRef C_Valuta1 As Double, ByRef InizioCa As Integer, ByRef FineCa As Integer)

        ' When IsNt holds for both amounts no row is written, but rrcd4 is still closed, as it is
        ' at the end.
        If IsNt(Euro) And IsNt(Importo) Then
            rrcd4.Close()
            Exit Sub
        End If

        ' With the handler below, a failing step shows its message and execution goes on with the
        ' next statement, so the second row can still be written after the first update fails.
        On Error GoTo errori

        ' iii then serves as the transaction number of both rows and of the range values set
        ' below.
        AggiornaProgressivoPrimaNota(iii)

        ChiusurPerFineEs.DGANr_Record.Text = iii


        Sede_Passaggio = Id_SedeGlobale

        ' InizioCa is filled only while IsNt holds for it, but FineCa is overwritten every call; a
        ' caller reusing both over calls numbered 120 and 121 ends with 120 to 121.
        If IsNt(InizioCa) Then InizioCa = iii
        N_Trans1 = iii
        N_Trans2 = iii
        FineCa = iii

        '''''CREO RECORD PRINCIPALE DARI
        With rrcd4
            ' First row, on CP_Conto: the amounts go on the deposit side and DValuta goes into
            ' Dvaluta.
            .AddNew()

            !IdSede = Id_SedeGlobale

            !NumeroTransazione = iii
            !DataTransazione = ChiusurPerFineEs.DataTransazione.Text
            !DataReport = ChiusurPerFineEs.DataTransazione.Text

            !Description = ChiusurPerFineEs.DGADescrizione.Text

            !Ref_Nr = ""

            !IdContatto = 0


            !IdConto = CP_Conto
            !IdGruppo = Conto_Collegato(!IdConto)

            ' Badge is copied only for accounts F_UsaBadge accepts.
            If F_UsaBadge(!IdConto) = True Then !Badge = rrcd0!Badge
            !IdSedeCompetenza = rrcd0!IdSedeCompetenza
            !IdSedeAmm = rrcd0!IdSedeAmm
            !IdProgettoRendiconto = C_Progetto
            !IdValuta = C_Valuta1
            !IdProgetto = Progetto_Collegato(!IdConto)

            !Spunta = 0
            !Correzione = 0

            !Definito = True

            !Importodepositi = 0
            !ImportoPrelievi = 0

            !EuroDepositi = 0
            !EuroPrelievi = 0

            !Dvaluta = 0
            !Avaluta = 0

            !DareRendiconto = 0
            !AvereRendiconto = 0


            !Importodepositi = Importo
            !ImportoPrelievi = 0

            !EuroDepositi = Euro
            !EuroPrelievi = 0

            !Dvaluta = DValuta
            !Avaluta = 0

            ' A negative amount moves to the opposite column as a positive, so each pair keeps one
            ' non-negative value; with Euro = -50, EuroDepositi becomes 0 and EuroPrelievi 50.
            If !Dvaluta < 0 Then
                !Avaluta = !Dvaluta * -1
                !Dvaluta = 0
            End If


            If !EuroPrelievi < 0 Then
                !EuroDepositi = !EuroPrelievi * -1
                !EuroPrelievi = 0
            End If

            If !EuroDepositi < 0 Then
                !EuroPrelievi = !EuroDepositi * -1
                !EuroDepositi = 0
            End If

            If !ImportoPrelievi < 0 Then
                !Importodepositi = !ImportoPrelievi * -1
                !ImportoPrelievi = 0
            End If

            If !Importodepositi < 0 Then
                !ImportoPrelievi = !Importodepositi * -1
                !Importodepositi = 0
            End If

            ' For currency 1001 the currency amounts are copied from the euro amounts after sign
            ' handling, so both pairs match.
            If !IdValuta = 1001 Then
                !Importodepositi = !EuroDepositi
                !ImportoPrelievi = !EuroPrelievi
            End If

            !DareRendiconto = 0
            !AvereRendiconto = 0

            !IsoValuta = F_ValutaIso(F_ValutaReport(!IdProgettoRendiconto))
            !TassoCambio = 1

        End With

        ' The first row is saved before the second AddNew starts a new one.
        Cn_rcd1Update(rrcd4)

        '''''CREO RECORD SECONDARIO DARI
        With rrcd4
            ' Second row, on rrcd0's account, mirrors the first with the amounts on the withdrawal
            ' side; with Euro = 100 the first row has EuroDepositi 100 and this one EuroPrelievi
            ' 100.
            .AddNew()

            !IdSede = Id_SedeGlobale

            !NumeroTransazione = iii
            !DataTransazione = ChiusurPerFineEs.DataTransazione.Text
            !DataReport = ChiusurPerFineEs.DataTransazione.Text

            !Description = ChiusurPerFineEs.DGADescrizione.Text

            !Ref_Nr = ""

            !IdConto = rrcd0!IdConto
            !IdGruppo = rrcd0!IdGruppo


            !IdContatto = 0
            ' The contact stays 0 unless rrcd0 has one and F_Anagrafica accepts the account.
            If IsNt(rrcd0!IdContatto) = False And F_Anagrafica(!IdConto) = True Then !IdContatto = rrcd0!IdContatto


            If F_UsaBadge(!IdConto) = True Then !Badge = rrcd0!Badge

            !IdProgettoRendiconto = C_Progetto
            !IdSedeCompetenza = rrcd0!IdSedeCompetenza
            !IdSedeAmm = rrcd0!IdSedeAmm
            !IdValuta = C_Valuta1
            !IdProgetto = Progetto_Collegato(!IdConto)

            !Spunta = 0
            !Correzione = 0


            !Definito = True

            !Importodepositi = 0
            !ImportoPrelievi = 0

            !EuroDepositi = 0
            !EuroPrelievi = 0

            !Dvaluta = 0
            !Avaluta = 0

            !DareRendiconto = 0
            !AvereRendiconto = 0


            !Importodepositi = 0
            !ImportoPrelievi = Importo

            !EuroDepositi = 0
            !EuroPrelievi = Euro
            !Avaluta = DValuta

            If !EuroPrelievi < 0 Then
                !EuroDepositi = !EuroPrelievi * -1
                !EuroPrelievi = 0
            End If

            If !EuroDepositi < 0 Then
                !EuroPrelievi = !EuroDepositi * -1
                !EuroDepositi = 0
            End If

            If !ImportoPrelievi < 0 Then
                !Importodepositi = !ImportoPrelievi * -1
                !ImportoPrelievi = 0
            End If

            If !Importodepositi < 0 Then
                !ImportoPrelievi = !Importodepositi * -1
                !Importodepositi = 0
            End If

            ' Avaluta is flipped first; the Dvaluta check after it then finds nothing negative.
            If !Avaluta < 0 Then
                !Dvaluta = !Avaluta * -1
                !Avaluta = 0
            End If
            If !Dvaluta < 0 Then
                !Avaluta = !Dvaluta * -1
                !Dvaluta = 0
            End If

            If !IdValuta = 1001 Then
                !Importodepositi = !EuroDepositi
                !ImportoPrelievi = !EuroPrelievi
            End If

            !DareRendiconto = 0
            !AvereRendiconto = 0

            !IsoValuta = F_ValutaIso(F_ValutaReport(!IdProgettoRendiconto))
            !TassoCambio = 1

        End With

        Cn_rcd1Update(rrcd4)

        ' Both rows share iii, and the caller must reopen rrcd4 before calling again.
        rrcd4.Close()

        P_AggiornaLoco(iii, Id_SedeGlobale)


        ' Keeps the normal path out of the handler.
        Exit Sub
errori:
        MsgBox(Err.Description)
        ' Resume Next skips only the statement that failed.
        Resume Next
    End Sub


End Module
