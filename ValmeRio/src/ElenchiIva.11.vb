' Describes one fixed-length text record of 1800 characters as character arrays laid end to end in
' declaration order. Each field carries two length attributes: MarshalAs with ByValArray fixes the
' array size when the structure is marshaled, and VBFixedString fixes it for Visual Basic file
' reads and writes. Both must change together if a width changes. Reordering members shifts every
' later field's position.
Imports System.Data.SqlClient
Imports System.Runtime.InteropServices

Partial Module ElenchiIva

    ''' <summary>
    ''' A new Riep1 does not allocate the arrays; each stays Nothing until it is assigned.
    ''' </summary>
    Public Structure Riep1
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
        <VBFixedString(1)> Public R1() As Char '( 1,  1) TIPO RECORD 
        ''' <summary>
        ''' R2 takes positions 2 to 9, right after the one-character record type.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
        <VBFixedString(8)> Public R2() As Char
        ''' <summary>
        ''' R3 takes positions 10 to 17.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
        <VBFixedString(8)> Public R3() As Char
        ''' <summary>
        ''' R4 through R25 are 22 fields of 20 characters each, covering positions 18 to 457; for
        ''' example R5 starts at 18 + 20 = 38.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)>
        <VBFixedString(20)> Public R4() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)>
        <VBFixedString(20)> Public R5() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)>
        <VBFixedString(20)> Public R6() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)>
        <VBFixedString(20)> Public R7() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)>
        <VBFixedString(20)> Public R8() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)>
        <VBFixedString(20)> Public R9() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)>
        <VBFixedString(20)> Public R10() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)>
        <VBFixedString(20)> Public R11() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)>
        <VBFixedString(20)> Public R12() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)>
        <VBFixedString(20)> Public R13() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)>
        <VBFixedString(20)> Public R14() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)>
        <VBFixedString(20)> Public R15() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)>
        <VBFixedString(20)> Public R16() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)>
        <VBFixedString(20)> Public R17() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)>
        <VBFixedString(20)> Public R18() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)>
        <VBFixedString(20)> Public R19() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)>
        <VBFixedString(20)> Public R20() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)>
        <VBFixedString(20)> Public R21() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)>
        <VBFixedString(20)> Public R22() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)>
        <VBFixedString(20)> Public R23() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)>
        <VBFixedString(20)> Public R24() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)>
        <VBFixedString(20)> Public R25() As Char
        ''' <summary>
        ''' R26 takes positions 458 to 1797, the largest block in the record.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1340)>
        <VBFixedString(1340)> Public R26() As Char
        ''' <summary>
        ''' R27 sits alone at position 1798.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
        <VBFixedString(1)> Public R27() As Char
        ''' <summary>
        ''' R28 fills positions 1799 to 1800, so the widths sum to 1 + 8 + 8 + 440 + 1340 + 1 + 2 =
        ''' 1800.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
        <VBFixedString(2)> Public R28() As Char
    End Structure

End Module
