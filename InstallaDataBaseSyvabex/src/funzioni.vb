' Shared helpers: a lookup of open forms by name and a formatter that pads a whole number on the
' left with a fill character.
Option Strict Off
Option Explicit On
Module funzioni
    Dim verofalso As Boolean
    ''' <summary>
    ''' The name match ignores case, so "prirenologon" finds the PrirenoLogon form. The result is
    ''' False when no open form matches.
    ''' </summary>
    Public Function IsLoaded(ByRef F_Form As String) As Boolean
        Dim i As Object
        For i = 0 To My.Application.OpenForms.Count - 1
            If LCase(My.Application.OpenForms(i).Name) = LCase(F_Form) Then
                Return True
            End If
        Next
        Return False
    End Function
    ''' <summary>
    ''' Pads CInt(N) on the left with Car up to Len characters, so N=7, Len=3, Car "0" gives "007";
    ''' when N has more digits than Len, one fill character is still kept, so 12345 with Len 3 gives
    ''' "012345".
    ''' </summary>
    Function FormatIntZero(ByVal N As Double, ByVal Len As Integer, ByVal Car As String) As String
        Dim N1 As String = Car
        If Not IsNumeric(N) Then

        Else
            Dim N2 As Integer = 0
            Dim N3 As String = ""
            Dim N4 As Integer = 0

            For i = 0 To Len - 1
                N3 = N3 & Car
            Next

            ' CInt rounds to the nearest integer with halves going to even, so 2.5 becomes 2.
            N2 = CInt(N)

            Select Case N2
                Case Is < 10
                    N4 = 1
                Case Is < 100
                    N4 = 2
                Case Is < 1000
                    N4 = 3
                Case Is < 10000
                    N4 = 4
                Case Is < 100000
                    N4 = 5
                Case Is < 1000000
                    N4 = 6
                Case Else
                    N4 = CStr(N2).Length
            End Select

            If N4 > Len Then
                N4 = Len - 1
            End If
            N3 = Left(N3, Len - N4) & N2
            N1 = N3
        End If

        FormatIntZero = N1

    End Function
End Module
