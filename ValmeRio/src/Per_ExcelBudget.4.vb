' Writes the bold total rows of a budget layout into an Excel sheet through MyXl, at four nesting
' levels: D totals sum a block of detail rows, C totals add up D total rows, B totals add up C
' total rows and A grand totals add up B total rows. Each level advances the shared row cursor z,
' builds one relative R1C1 formula in Stringa and copies it into the same set of value columns.
' Rows pass upward through arrays: Totali_D records its row in arrayRigheD, Totali_C in
' arrayRigheB, Totali_B in arrayRigheA. Each level clears the counters of the levels below, so
' inner totals must be written before the outer totals that consume them.
Imports System.Data.OleDb
Imports VB = Microsoft.VisualBasic

Module Per_ExcelBudget
    ''' <summary>
    ''' First value column; every total row writes its formula here, and any further columns follow
    ''' to its right.
    ''' </summary>
    Public Colonne1 As Integer
    Public Riga_InizioA As Integer
    Public Riga_InizioB As Integer
    Public Riga_InizioC As Integer
    '-------------------
    Public Riga_InizioD As Integer


    '---------------------

    Public memoria_a As String
    ''' <summary>
    ''' memoria_a labels A grand totals, memoria_b labels both B grand totals and C totals, and
    ''' memoria_c labels D totals.
    ''' </summary>
    Public memoria_b As String
    Public memoria_c As String



    Private i As Short
    Private ff As Short
    ''' <summary>
    ''' Current worksheet row; each Totali_ routine increments it before writing, so it points at
    ''' the last total row written.
    ''' </summary>
    Private z As Integer
    Private N As Integer
    Private Col As Integer
    Private F As Integer

    Public ContaLivelli As Double
    Public VeroC As Boolean

    ''' <summary>
    ''' With one level, sums from Riga_InizioA and records the row in arrayRighe; otherwise writes a
    ''' D total first and then adds the B total rows held in arrayRigheA.
    ''' </summary>
    Private Sub Totali_A(ByRef N_revisione As Integer, ByRef N_Interim As Integer, ByRef DateArray() As Date)

        ' Example: Riga_InizioA = 4 and z becoming 9 give ff = 5, so R[-5]C:R[-1]C covers rows 4
        ' to 8.
        If IsNt(ContaLivelli) = True Or ContaLivelli = 1 Then
            'Esiste solo il secondo Livello a come successione

            z += 1
            Col = Colonne1
            ff = z - Riga_InizioA
            Stringa = ("=Somma(R[-" & ff & "]C:R[-1]C)")
            arrayRighe(rr) = z
            If rr < 100 Then rr += 1

        Else

            ' Two rows are skipped, and Totali_D then advances z again and replaces Stringa, so
            ' the offsets below count back from the row Totali_D leaves in z.
            z += 1
            z += 1

            '----------Totali a D
            Totali_D(
               N_revisione,
               N_Interim,
               DateArray)


            ' Consumed entries are reset to zero; B totals at rows 20 and 31 with z = 35 give
            ' "=(R[-15]C)+(R[-4]C)".
            ff = z - arrayRigheA(0)
            arrayRigheA(0) = 0
            Stringa = ("=(R[-" & ff & "]C)")
            If rrA > 0 Then
                For i = 1 To rrA - 1
                    If IsNt(z - arrayRigheA(i)) Then
                    Else
                        ff = z - arrayRigheA(i)
                        arrayRigheA(i) = 0
                        Stringa = (Stringa & "+(R[-" & ff & "]C)")
                    End If
                Next
            End If

            ' Clearing every lower counter makes the next top-level group start with empty row
            ' lists.
            rrA = 0
            rrB = 0
            rrc = 0
            rrD = 0
            arrayRighe(rr) = z
            If rr < 100 Then rr += 1

        End If

        MyXl.Application.Cells(z, 3).Value = "Grand Total  " & memoria_a

        MyXl.Application.Cells(z, 3).Font.Bold = True

        Col = Colonne1
        MyXl.Application.Cells(z, Col).Value = Stringa
        MyXl.Application.Cells(z, Col).Font.Bold = True

        ' The benchmark and revision columns are written only when IsNt(N_revisione) is false;
        ' otherwise the interim columns start right after Colonne1.
        If IsNt(N_revisione) = True Then

        Else

            Col += 1  ' imposto la Data del Benchmark di destra
            MyXl.Application.Cells(z, Col).Value = Stringa
            MyXl.Application.Cells(z, Col).Font.Bold = True

            Col += 1  ' imposto la Data Revisione di destra
            MyXl.Application.Cells(z, Col).Value = Stringa
            MyXl.Application.Cells(z, Col).Font.Bold = True
        End If

        F = Col
        ' Each interim takes four columns, with the formula in the first and third. Example:
        ' Colonne1 = 5 plus revision columns 6 and 7 and N_Interim = 2 write columns 8, 10, 12 and
        ' 14, then the final column 16.
        For N = 0 To N_Interim - 1
            Col += 1

            MyXl.Application.Cells(z, Col).Value = Stringa
            MyXl.Application.Cells(z, Col).Font.Bold = True

            F += 1
            Col += 1

            F += 1
            Col += 1
            MyXl.Application.Cells(z, Col).Value = Stringa
            MyXl.Application.Cells(z, Col).Font.Bold = True

            Col += 1
        Next

        Col += 1
        MyXl.Application.Cells(z, Col).Value = Stringa
        MyXl.Application.Cells(z, Col).Font.Bold = True
        ' N holds the last written column so the colouring loop spans columns 1 to N.
        N = Col
        '-----------

        For F = 1 To N
            MyXl.Application.Cells(z, F).Font.ColorIndex = 2
            MyXl.Application.Cells(z, F).Interior.ColorIndex = 41
        Next

    End Sub

    ''' <summary>
    ''' Starts from the first C total row in arrayRigheB(0), or sums from Riga_InizioB when IsNt of
    ''' that entry is true, then adds further C total rows; its own row goes into arrayRigheA for
    ''' Totali_A.
    ''' </summary>
    Private Sub Totali_B(ByRef N_revisione As Integer, ByRef N_Interim As Integer, ByRef DateArray() As Date)

        VeroC = False

        z += 1

        If IsNt(arrayRigheB(0)) = False Then
            ff = z - arrayRigheB(0)
            Stringa = ("=(R[-" & ff & "]C)")
            arrayRigheB(0) = 0

        Else

            ff = z - Riga_InizioB
            Stringa = ("=Somma(R[-" & ff & "]C:R[-1]C)")

        End If

        ' Index 0 is already the first term, so the loop starts at 1; with rrB of 0 or 1 nothing
        ' is added.
        If rrB > 0 Then
            For i = 1 To rrB - 1
                If IsNt(z - arrayRigheB(i)) Then
                Else
                    ff = z - arrayRigheB(i)
                    arrayRigheB(i) = 0
                    Stringa = (Stringa & "+(R[-" & ff & "]C)")
                End If
            Next
        End If

        ' Once rrA reaches 100 it stops growing, so later rows reuse index 100.
        arrayRigheA(rrA) = z
        If rrA < 100 Then rrA += 1
        rrB = 0
        rrc = 0
        rrD = 0

        Col = Colonne1

        MyXl.Application.Cells(z, 3).Value = "Grand Total  " & memoria_b
        MyXl.Application.Cells(z, 3).Font.Bold = True


        MyXl.Application.Cells(z, Col).Value = Stringa
        MyXl.Application.Cells(z, Col).Font.Bold = True

        If IsNt(N_revisione) Then

        Else

            Col += 1  ' imposto la data del Benchmark di destra
            MyXl.Application.Cells(z, Col).Value = Stringa
            MyXl.Application.Cells(z, Col).Font.Bold = True

            Col += 1  ' imposto la Data Revisione
            MyXl.Application.Cells(z, Col).Value = Stringa
            MyXl.Application.Cells(z, Col).Font.Bold = True

        End If

        F = Col
        For N = 0 To N_Interim - 1
            Col += 1
            MyXl.Application.Cells(z, Col).Value = Stringa
            MyXl.Application.Cells(z, Col).Font.Bold = True
            SottolineaMarked(z, Col)

            F += 1
            Col += 1

            F += 1
            Col += 1
            MyXl.Application.Cells(z, Col).Value = Stringa
            MyXl.Application.Cells(z, Col).Font.Bold = True

            Col += 1
        Next
        Col += 1
        MyXl.Application.Cells(z, Col).Value = Stringa
        MyXl.Application.Cells(z, Col).Font.Bold = True
        N = Col
        '---------------

        For F = 1 To N
            ' B rows change only the fill colour and leave the font colour as it is.
            MyXl.Application.Cells(z, F).Interior.ColorIndex = 40
        Next

    End Sub

    ''' <summary>
    ''' Same scheme as Totali_B over the D total rows in arrayRigheD, falling back to a Somma from
    ''' Riga_InizioC; the row is stored in arrayRigheB.
    ''' </summary>
    Private Sub Totali_C(ByRef N_revisione As Integer, ByRef N_Interim As Integer, ByRef DateArray() As Date)

        z += 1

        If IsNt(arrayRigheD(0)) = False Then
            ff = z - arrayRigheD(0)
            Stringa = ("=(R[-" & ff & "]C)")
            arrayRigheD(0) = 0

        Else

            ff = z - Riga_InizioC
            Stringa = ("=Somma(R[-" & ff & "]C:R[-1]C)")

        End If

        If rrD > 0 Then
            For i = 1 To rrD - 1
                If IsNt(z - arrayRigheD(i)) Then
                Else
                    ff = z - arrayRigheD(i)
                    arrayRigheD(i) = 0
                    Stringa = (Stringa & "+(R[-" & ff & "]C)")
                End If
            Next
        End If

        ' Clearing rrD keeps the consumed D rows out of the next C total.
        rrD = 0
        rrc = 0
        arrayRigheB(rrB) = z
        If rrB < 100 Then rrB += 1

        Col = Colonne1

        MyXl.Application.Cells(z, 3).Value = "Total " & memoria_b
        MyXl.Application.Cells(z, 3).Font.Bold = True

        MyXl.Application.Cells(z, Col).Value = Stringa
        MyXl.Application.Cells(z, Col).Font.Bold = True

        If IsNt(N_revisione) Then

        Else

            Col += 1  ' imposto la Data Benchmark
            MyXl.Application.Cells(z, Col).Value = Stringa
            MyXl.Application.Cells(z, Col).Font.Bold = True

            Col += 1  ' imposto la Data revisione
            MyXl.Application.Cells(z, Col).Value = Stringa
            MyXl.Application.Cells(z, Col).Font.Bold = True
        End If


        F = Col
        For N = 0 To N_Interim - 1
            Col += 1
            MyXl.Application.Cells(z, Col).Value = Stringa
            MyXl.Application.Cells(z, Col).Font.Bold = True

            F += 1
            Col += 1

            F += 1
            Col += 1
            MyXl.Application.Cells(z, Col).Value = Stringa
            MyXl.Application.Cells(z, Col).Font.Bold = True

            Col += 1
        Next
        Col += 1
        MyXl.Application.Cells(z, Col).Value = Stringa
        MyXl.Application.Cells(z, Col).Font.Bold = True
        N = Col
        '-----------

        For F = 1 To N
            MyXl.Application.Cells(z, F).Font.ColorIndex = 2
            MyXl.Application.Cells(z, F).Interior.ColorIndex = 44
        Next

    End Sub

    ''' <summary>
    ''' Sums the detail rows from Riga_InizioD to the row above, registers its row in arrayRigheD
    ''' for the next Totali_C, and applies no colouring.
    ''' </summary>
    Private Sub Totali_D(ByRef N_revisione As Integer, ByRef N_Interim As Integer, ByRef DateArray() As Date)

        z += 1
        ' Example: Riga_InizioD = 10 and z becoming 15 give ff = 5, covering rows 10 to 14.
        ff = z - Riga_InizioD
        Stringa = ("=Somma(R[-" & ff & "]C:R[-1]C)")
        arrayRigheD(rrD) = z
        If rrD < 100 Then rrD += 1

        Col = Colonne1

        MyXl.Application.Cells(z, 3).Value = "Total " & memoria_c
        MyXl.Application.Cells(z, 3).Font.Bold = True

        MyXl.Application.Cells(z, Col).Value = Stringa
        MyXl.Application.Cells(z, Col).Font.Bold = True

        If IsNt(N_revisione) Then

        Else

            Col += 1 ' imposto la data Benchmark
            MyXl.Application.Cells(z, Col).Value = Stringa
            MyXl.Application.Cells(z, Col).Font.Bold = True

            Col += 1 ' impostare la data Revisione

            MyXl.Application.Cells(z, Col).Value = Stringa
            MyXl.Application.Cells(z, Col).Font.Bold = True

        End If

        F = Col
        For N = 0 To N_Interim - 1
            Col += 1
            MyXl.Application.Cells(z, Col).Value = Stringa
            MyXl.Application.Cells(z, Col).Font.Bold = True

            F += 1
            Col += 1

            F += 1
            Col += 1
            MyXl.Application.Cells(z, Col).Value = Stringa
            MyXl.Application.Cells(z, Col).Font.Bold = True

            Col += 1
        Next
        Col += 1
        MyXl.Application.Cells(z, Col).Value = Stringa
        MyXl.Application.Cells(z, Col).Font.Bold = True

        ' The next detail block begins directly below this total row.
        Riga_InizioD = z + 1


    End Sub

End Module
