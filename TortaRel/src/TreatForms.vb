''' <summary>
''' Keeps a history of form names so the program can open forms and step back through them. L_Form
''' holds the names from index 0 to I_load. LoadForm adds a name, ReplForm overwrites the newest
''' one, and Back_Form removes it and redisplays the one before it. IsLd searches the history.
''' ShowForm and ViewForm turn a name into a form, and any name they don't list resets the history
''' to Avvio_Azienda.
''' </summary>
Module TreatForms
    Public L_Form() As String
    Public I_load As Double
    Public Sub LoadForm(ByRef NomeForm As String, ByRef SiNo As Boolean)
        If SiNo = True Then
            I_load = I_load + 1
            ' Preserve keeps earlier entries. For example, with I_load at 2 the array grows to
            ' index 3 and the name is stored there.
            ReDim Preserve L_Form(I_load)
            L_Form(I_load) = NomeForm
        End If
        ' This check runs after the push, so loading "avvio_azienda" always leaves a history with
        ' just that one entry.
        If LCase(NomeForm) = "avvio_azienda" Or IsNt(NomeForm) = True Then
            ReDim L_Form(0)
            L_Form(0) = NomeForm
            I_load = 0
        End If
        ' ShowForm matches case-sensitively, unlike the check above.
        ShowForm(NomeForm)
    End Sub
    Public Sub ReplForm(ByRef NomeForm As String)
        ' Replaces the newest entry without growing the array, so at least one entry must already
        ' exist.
        L_Form(I_load) = NomeForm
        ShowForm(NomeForm)
    End Sub
    Public Sub Back_Form()
        I_load = I_load - 1
        ' Clamps at the root. Going back from I_load 0 gives -1 and then 0, so the first form is
        ' shown again.
        If IsNt(I_load) = True Or I_load < 0 Then
            I_load = 0
        End If
        ' Shrinking drops the entry that was just left.
        ReDim Preserve L_Form(I_load)
        ViewForm(L_Form(I_load))
    End Sub
    Public Function IsLd(ByRef F_Form As String) As Boolean
        Dim I As Integer
        For I = 0 To I_load
            Stringa = L_Form(I)
            ' Compares without regard to case.
            If LCase(L_Form(I)) = LCase(F_Form) Then
                IsLd = True
                Exit Function
            End If
        Next
        IsLd = False
    End Function
    Public Sub ShowForm(ByRef n As String)
        Select Case n
            Case "caricasedecentrale"
                CaricaSedeCentrale.Show()
            Case "CondizioniPagamento"
                CondizioniPagamento.Show()
            Case "CondizioniPagamentoDecorrenza"
                CondizioniPagamentoDecorrenza.Show()
            Case "frmComuni"
                frmComuni.Show()
            Case "frmDatiAzienda"
                FrmDatiAzienda.Show()
            Case "I_Iva_sezionali"
                I_Iva_sezionali.Show()
            Case "Login"
                Login.Show()
            Case "Avvio_Sitgen"
                Avvio_Sitgen.Show()
            Case "stati"
                stati.Show()
            Case "TabelleBustePaga"
                TabelleBustePaga.Show()
            Case "avvio_1"
                Avvio_1.Show()
            Case Else
                ' An unlisted name clears the history and falls back to Avvio_Azienda.
                I_load = 0
                ReDim L_Form(0)
                L_Form(I_load) = "Avvio_Azienda"
                Avvio_Azienda.Show()
        End Select
    End Sub
    Public Sub ViewForm(ByRef n As String)
        ' Any error while changing visibility is skipped, and the Sub still returns.
        On Error Resume Next
        Select Case n
            Case "caricasedecentrale"
                CaricaSedeCentrale.Visible = True
            Case "CondizioniPagamento"
                CondizioniPagamento.Visible = True
            Case "CondizioniPagamentoDecorrenza"
                CondizioniPagamentoDecorrenza.Visible = True
            Case "frmComuni"
                frmComuni.Visible = True
            Case "frmDatiAzienda"
                FrmDatiAzienda.Visible = True
            Case "I_Iva_sezionali"
                I_Iva_sezionali.Visible = True
            Case "Login"
                Login.Visible = True
            Case "Avvio_Sitgen"
                Avvio_Sitgen.Visible = True
            Case "stati"
                stati.Visible = True
            Case "TabelleBustePaga"
                TabelleBustePaga.Visible = True
            Case "avvio_1"
                Avvio_1.Visible = True
            Case Else
                ' Resets the history the same way ShowForm does, but unhides the form instead of
                ' showing it.
                I_load = 0
                ReDim L_Form(0)
                L_Form(I_load) = "Avvio_Azienda"
                Avvio_Azienda.Visible = True
        End Select
    End Sub
End Module
