' Refreshes forecast fund data for one project and year, using shared module state such as F_sede,
' AnnoPrev and Id_sede. ElaboraSituazioneFondi runs four export steps in a fixed order and then
' calls Close_rrcd. Aggiorna_MEP shows progress bars, fills in missing defaults, loads reported
' spending, repairs the forecast and then updates spending.
Partial Module UpdatePrevisionali
    Dim P1, PP1, P, PP As Double
    Public Sub ElaboraSituazioneFondi(ByRef C_Sede As Double, ByRef C_Progetto As Double, ByRef AnnoPrev As Integer, ByRef SiNo As Double)
        ' Errors jump to errore, whose Resume Next continues at the next step, so a failing export
        ' does not stop Close_rrcd from running.
        On Error GoTo errore
        ExpSaldoLiquido(C_Sede, C_Progetto, AnnoPrev)
        ExpIncassiPrev(C_Sede, C_Progetto, AnnoPrev)
        ExpInviiPrev(C_Sede, C_Progetto, AnnoPrev)
        ExpSpesePrev(C_Sede, C_Progetto, AnnoPrev)
        Close_rrcd()
        Exit Sub
errore:
        Resume Next
    End Sub
    Public Sub Aggiorna_previsionaliSCReport(ByVal anno As Integer, ByVal C_Progetto As Double, ByVal C_SedeProgetto As Integer, ByVal PChiusi As Boolean)
        ' Only C_Progetto and PChiusi are passed on; anno and C_SedeProgetto are not used.
        Call Ripara_PrevisionaleRapido(C_Progetto, PChiusi)
    End Sub

    Public Sub Aggiorna_MEP(ByVal anno As Integer, ByVal C_Progetto As Double, ByVal UsaSC As Boolean, ByVal PChiusi As Boolean)
        Dim C_SedeProgetto As Integer

        If IsNothing.IsNt(C_Progetto) Then Exit Sub

        If TreatForms.IsLd("Avvio_Previsionali") Then
            Avvio_Previsionali.ProgressBar3.Visible = True
            Avvio_Previsionali.ProgressBar4.Visible = True
        End If

        If IsNothing.IsNt(F_sede) Then F_sede = 0
        ' AnnoPrev is taken from anno only when it is empty, so a year set earlier stays in effect
        ' for CaricaSpesoRendiconto.
        If IsNothing.IsNt(AnnoPrev) Then AnnoPrev = anno

        C_SedeProgetto = ValutaIdeale.F_SedeProgetto(C_Progetto)

        ' Id_sede gets F_sede after the default of 0 has been applied.
        Id_sede = F_sede
        Call CaricaSpesoRendiconto(C_Progetto, AnnoPrev, C_SedeProgetto)

        Call Ripara_PrevisionaleRapido(C_Progetto, PChiusi)
        Call Update_SpesoPrevSC(C_Progetto, C_SedeProgetto)

        If TreatForms.IsLd("Avvio_Previsionali") Then
            Avvio_Previsionali.ProgressBar3.Visible = False
            Avvio_Previsionali.ProgressBar4.Visible = False
        End If
    End Sub


End Module
