' Keeps a history of opened form names in L_Form, with I_load as the index of its top entry, and
' shows forms by finding their default instances by name. LoadForm pushes a name and shows it,
' ReplForm overwrites the top entry, Back_Form drops the top and makes the previous form visible,
' and IsLd searches the history. Any name that matches no form resets the history to
' Avvio_Azienda.
Imports System.Runtime.InteropServices.Marshal
Imports System.Math
Partial Module TreatForms
    Public L_Form() As String
    Public I_load As Double
    Public Sub LoadForm(ByRef NomeForm As String, Optional ByRef SiNo As Boolean = True)
        ' With SiNo False the form is shown without being recorded in the history.
        If SiNo = False Then
        Else
            I_load = I_load + 1
            ' ReDim Preserve grows the array to index I_load and keeps the earlier entries.
            ReDim Preserve L_Form(I_load)
            L_Form(I_load) = NomeForm
            If IsNt(NomeUserNpw) = False Then
                NomePc = NomeUserNpw
                UserName = NomeUserNpw
            End If
        End If
        ' When IsNt holds for the name, the history restarts with Avvio_1 as its only entry.
        If IsNt(NomeForm) Then
            I_load = 0 : ReDim L_Form(0)
            L_Form(I_load) = "Avvio_1"
        End If
        ShowForm(NomeForm)
    End Sub
    Public Sub ReplForm(ByRef NomeForm As String)
        L_Form(I_load) = NomeForm
        ShowForm(NomeForm)
    End Sub
    Public Sub Back_Form()
        I_load = I_load - 1
        If IsNt(I_load) Or I_load < 0 Then I_load = 0
        ' Shrinking keeps only entries 0 to I_load, so the top entry is dropped: with [A,B,C] and
        ' I_load 2, the array becomes [A,B] and B is made visible.
        ReDim Preserve L_Form(I_load)
        ViewForm(L_Form(I_load))
    End Sub
    Public Function IsLd(ByRef F_Form As String) As Boolean
        Dim H As Integer
        For H = 0 To I_load
            ' Stringa is left holding the last entry compared.
            Stringa = L_Form(H)
            If LCase(L_Form(H)) = LCase(F_Form) Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' Shows the form whose class is named n (any case); a name that is no form resets the history
    ''' to the company form Avvio_Azienda and shows it.
    ''' </summary>
    Public Sub ShowForm(ByRef n As String)
        Dim F As Form = TrovaForm(n)
        If F Is Nothing Then
            I_load = 0
            ReDim L_Form(0)
            L_Form(I_load) = "Avvio_Azienda"
            Avvio_Azienda.Show()
        Else
            F.Show()
        End If
    End Sub

    Public Sub ViewForm(ByRef n As String)
        On Error Resume Next
        Dim F As Form = TrovaForm(n)
        If F Is Nothing Then
            I_load = 0
            ReDim L_Form(0)
            L_Form(I_load) = "Avvio_Azienda"
            Avvio_Azienda.Visible = True
        Else
            F.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' The default instance (My.Forms) of the form class named n, or of its "_14" copy, or Nothing.
    ''' </summary>
    Private Function TrovaForm(ByVal n As String) As Form
        Dim P As Reflection.PropertyInfo
        For Each Nome As String In {n, n & "_14"}
            P = My.Forms.GetType().GetProperty(Nome, Reflection.BindingFlags.Public Or Reflection.BindingFlags.Instance Or Reflection.BindingFlags.IgnoreCase)
            If P IsNot Nothing Then Return P.GetValue(My.Forms, Nothing)
        Next
        Return Nothing
    End Function

End Module
