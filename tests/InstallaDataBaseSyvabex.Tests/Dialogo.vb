Imports System.Reflection
Imports System.Threading

''' <summary>
''' One start of program 008 showing its dialog NpwLogon: in an application domain of its own, as
''' the program keeps its state in modules. Dispose ends the program (the dialog's OK does it with
''' End, which would end the tests too: its last message "Done" is left open instead, and the domain
''' of a program waiting there stays, as unloading it would go on to that End).
''' </summary>
Friend Class Dialogo
    Implements IDisposable

    Private ReadOnly Dominio As AppDomain
    Private ReadOnly G As Guida

    ''' <summary>Starts the dialog: its Load and Shown run.</summary>
    Sub New(Optional fileBak As String = Nothing)
        Dominio = AppDomain.CreateDomain("InstallaDataBaseSyvabex", Nothing, AppDomain.CurrentDomain.SetupInformation)
        G = CType(Dominio.CreateInstanceAndUnwrap(GetType(Guida).Assembly.FullName, GetType(Guida).FullName), Guida)
        G.Mostra(fileBak)
    End Sub

    ''' <summary>The texts of the message boxes shown so far.</summary>
    ReadOnly Property Messaggi As String()
        Get
            Return G.Messaggi
        End Get
    End Property

    Sub Scrivi(controllo As String, testo As String)
        G.Scrivi(controllo, testo)
    End Sub

    ''' <summary>Enter in a control: its KeyPress handler runs as the form joins it.</summary>
    Sub Invio(controllo As String)
        G.Invio(controllo)
    End Sub

    Sub Premi(controllo As String)
        G.Premi(controllo)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If Not Messaggi.Contains("Done") Then AppDomain.Unload(Dominio)
    End Sub
End Class

''' <summary>
''' Drives the dialog on a thread of its own, in the program's domain: answers each message box
''' with its first button (Yes/OK) and the .bak file dialog with the file given.
''' </summary>
Friend Class Guida
    Inherits MarshalByRefObject

    Private ReadOnly Scritti As New List(Of String)
    Private FileBak As String
    Private Form As NpwLogon
    Private ReadOnly Lavoro As New AutoResetEvent(False)
    Private ReadOnly Fatto As New AutoResetEvent(False)
    Private Azione As Action
    Private Errore As String

    Public ReadOnly Property Messaggi As String()
        Get
            SyncLock Scritti
                Return Scritti.ToArray()
            End SyncLock
        End Get
    End Property

    Sub Mostra(bak As String)
        FileBak = bak
        Dim filo As New Thread(AddressOf Esegui) With {.IsBackground = True}
        filo.SetApartmentState(ApartmentState.STA)
        filo.Start()
        Esegui(Sub() Form.Show())
    End Sub

    Sub Scrivi(controllo As String, testo As String)
        Esegui(Sub() Form.Controls(controllo).Text = testo)
    End Sub

    Sub Invio(controllo As String)
        Esegui(Sub() GetType(Control).GetMethod("OnKeyPress", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(Form.Controls(controllo), {New KeyPressEventArgs(ChrW(13))}))
    End Sub

    Sub Premi(controllo As String)
        Esegui(Sub() CType(Form.Controls(controllo), Button).PerformClick())
    End Sub

    ''' <summary>Runs a step on the dialog's thread; returns when it ends or the program says "Done".</summary>
    Private Sub Esegui(passo As Action)
        Azione = passo
        Lavoro.Set()
        If Not Fatto.WaitOne(600000) Then Throw New TimeoutException("the dialog did not answer")
        If Errore IsNot Nothing Then Throw New InvalidOperationException(Errore)
    End Sub

    Private Sub Esegui()
        Dim t As New System.Windows.Forms.Timer With {.Interval = 100}
        AddHandler t.Tick, AddressOf Rispondi
        t.Start()
        Form = New NpwLogon()
        Do
            Lavoro.WaitOne()
            Errore = Nothing
            Try
                Azione()
                Application.DoEvents()
            Catch ex As Exception
                Errore = ex.ToString()
            End Try
            Fatto.Set()
        Loop
    End Sub

    Private Shared Function Campo(o As Object, nome As String) As Object
        Dim t = o.GetType()
        While t.GetField(nome, BindingFlags.Instance Or BindingFlags.NonPublic) Is Nothing
            t = t.BaseType
        End While
        Return t.GetField(nome, BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(o)
    End Function

    Private Sub Rispondi(sender As Object, e As EventArgs)
        For Each f In Application.OpenForms.Cast(Of Form)().ToList()
            If f.Visible AndAlso f.GetType().Name = "MessageBoxForm" AndAlso Not Messaggi.Contains("Done") Then
                Dim testo = CStr(Campo(f, "msgbox_text"))
                SyncLock Scritti
                    Scritti.Add(testo)
                End SyncLock
                If testo = "Done" Then
                    Fatto.Set()
                Else
                    CType(Campo(f, "buttons"), Button())(0).PerformClick()
                End If
            End If
        Next
        Dim apri = CType(Campo(Form.CommonDialog1, "openSaveButton"), Button)
        If apri.FindForm() IsNot Nothing AndAlso apri.FindForm().Visible Then
            CType(Campo(Form.CommonDialog1, "fileNameComboBox"), ComboBox).Text = FileBak
            apri.PerformClick()
        End If
    End Sub
End Class
