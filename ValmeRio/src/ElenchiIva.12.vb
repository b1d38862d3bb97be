' Describes one fixed-length text record of 1800 characters as a structure of character-array
' fields placed back to back inside the partial module ElenchiIva. The structure has no methods:
' all of its behaviour lies in the field order and the two length attributes on each field, which
' together fix every offset. The Imports line supplies MarshalAs and UnmanagedType, which give
' each array an inline length when the structure is marshalled. The record holds no field names or
' separators, so a field can be found only by its position, and these lengths and this order are
' the format itself.
Imports System.Runtime.InteropServices

Partial Module ElenchiIva

    ''' <summary>
    ''' Fixed-length record of 1800 characters: 1 leading character, 70 pairs of an 8-character
    ''' field and a 16-character description (70 × 24 = 1680), 116 filler, 1 control character and 2
    ''' for the line ending. Every field's offset comes from the sizes of the fields above it and
    ''' their order. Adding, removing, resizing or reordering a field moves everything after it, so
    ''' the record no longer matches files written with this layout.
    ''' </summary>
    Public Structure RtCli
        ''' <summary>
        ''' Offset 0, length 1. This is the only field before the pairs. Its size sets the start of
        ''' every pair.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1), VBFixedString(1)> Public RC0() As Char
        ''' <summary>
        ''' Pair 1 starts at offset 1. The fields are named RC, then the pair number, then 1 for the
        ''' 8-character field or 2 for the 16-character description.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8), VBFixedString(8)> Public RC11() As Char
        ''' <summary>
        ''' The SizeConst and VBFixedString values must stay equal on each field. One sets the
        ''' length when marshalled and the other the length in VB file I/O, and the two views of the
        ''' record must agree.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16), VBFixedString(16)> Public RC12() As Char
        ''' <summary>
        ''' Pair 2 starts at 1 + 1 × 24 = 25, right after pair 1's description ends at offset 24.
        ''' Each later pair starts 24 characters after the one before it.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8), VBFixedString(8)> Public RC21() As Char
        ''' <summary>
        ''' This description covers offsets 33 to 48. In general, pair n has its field at 1 + (n −
        ''' 1) × 24 and its description 8 characters after that.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16), VBFixedString(16)> Public RC22() As Char
        ''' <summary>
        ''' Pair 3 has its field at 1 + 2 × 24 = 49 and its description at 57, ending at 72.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8), VBFixedString(8)> Public RC31() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16), VBFixedString(16)> Public RC32() As Char
        ''' <summary>
        ''' Like every field here, this array is Nothing in a newly created RtCli, because a
        ''' structure does not create its array fields. An array of 8 characters has to be assigned
        ''' before its elements can be set or read, and indexing a field that is still Nothing
        ''' throws.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8), VBFixedString(8)> Public RC41() As Char
        ''' <summary>
        ''' RtCli is a value type but its fields are arrays, so assigning one RtCli to another
        ''' copies only the array references. Both copies then share the same characters, and a
        ''' change made through one shows in the other.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16), VBFixedString(16)> Public RC42() As Char
        ''' <summary>
        ''' Pair 5 has its field at 1 + 4 × 24 = 97 and its description at 105 to 120.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8), VBFixedString(8)> Public RC51() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16), VBFixedString(16)> Public RC52() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8), VBFixedString(8)> Public RC61() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16), VBFixedString(16)> Public RC62() As Char
        ''' <summary>
        ''' Pair 7 has its field at 1 + 6 × 24 = 145 and its description at 153 to 168.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8), VBFixedString(8)> Public RC71() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16), VBFixedString(16)> Public RC72() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8), VBFixedString(8)> Public RC81() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16), VBFixedString(16)> Public RC82() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8), VBFixedString(8)> Public RC91() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16), VBFixedString(16)> Public RC92() As Char
        ''' <summary>
        ''' Pair 10 has its field at 1 + 9 × 24 = 217 and its description at 225 to 240.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8), VBFixedString(8)> Public RC101() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16), VBFixedString(16)> Public RC102() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8), VBFixedString(8)> Public RC111() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16), VBFixedString(16)> Public RC112() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8), VBFixedString(8)> Public RC121() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16), VBFixedString(16)> Public RC122() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8), VBFixedString(8)> Public RC131() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16), VBFixedString(16)> Public RC132() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8), VBFixedString(8)> Public RC141() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16), VBFixedString(16)> Public RC142() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8), VBFixedString(8)> Public RC151() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16), VBFixedString(16)> Public RC152() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8), VBFixedString(8)> Public RC161() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16), VBFixedString(16)> Public RC162() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8), VBFixedString(8)> Public RC171() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16), VBFixedString(16)> Public RC172() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8), VBFixedString(8)> Public RC181() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16), VBFixedString(16)> Public RC182() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8), VBFixedString(8)> Public RC191() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16), VBFixedString(16)> Public RC192() As Char
        ''' <summary>
        ''' Pair 20 has its field at 1 + 19 × 24 = 457 and its description at 465 to 480.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8), VBFixedString(8)> Public RC201() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16), VBFixedString(16)> Public RC202() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8), VBFixedString(8)> Public RC211() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16), VBFixedString(16)> Public RC212() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8), VBFixedString(8)> Public RC221() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16), VBFixedString(16)> Public RC222() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8), VBFixedString(8)> Public RC231() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16), VBFixedString(16)> Public RC232() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8), VBFixedString(8)> Public RC241() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16), VBFixedString(16)> Public RC242() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8), VBFixedString(8)> Public RC251() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16), VBFixedString(16)> Public RC252() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8), VBFixedString(8)> Public RC261() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16), VBFixedString(16)> Public RC262() As Char
        ''' <summary>
        ''' Pair 27 has its field at 1 + 26 × 24 = 625 and its description at 633 to 648.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8), VBFixedString(8)> Public RC271() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16), VBFixedString(16)> Public RC272() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8), VBFixedString(8)> Public RC281() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16), VBFixedString(16)> Public RC282() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8), VBFixedString(8)> Public RC291() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16), VBFixedString(16)> Public RC292() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8), VBFixedString(8)> Public RC301() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16), VBFixedString(16)> Public RC302() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8), VBFixedString(8)> Public RC311() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16), VBFixedString(16)> Public RC312() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8), VBFixedString(8)> Public RC321() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16), VBFixedString(16)> Public RC322() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8), VBFixedString(8)> Public RC331() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16), VBFixedString(16)> Public RC332() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8), VBFixedString(8)> Public RC341() As Char
        ''' <summary>
        ''' Pair 34's field is at 793 and this description covers 801 to 816, so pair 35, the fields
        ''' RC351 and RC352, starts at 1 + 34 × 24 = 817.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16), VBFixedString(16)> Public RC342() As Char
        ''' <summary>
        ''' Pair 36 starts halfway through the pairs, at offset 1 + 35 × 24 = 841, with its
        ''' description at 849.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8), VBFixedString(8)> Public RC351() As Char
        ''' <summary>
        ''' Pair 35's description sits at 817 + 8 = 825 and fills up to 840. That closes the first
        ''' half of the 70 pairs, 35 × 24 = 840 characters counted from offset 1.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16), VBFixedString(16)> Public RC352() As Char
        ''' <summary>
        ''' Pair 36 is the first of the second half. Its field starts at 1 + 35 × 24 = 841, just
        ''' after 840, and its description covers 849 to 864.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8), VBFixedString(8)> Public RC361() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16), VBFixedString(16)> Public RC362() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8), VBFixedString(8)> Public RC371() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16), VBFixedString(16)> Public RC372() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8), VBFixedString(8)> Public RC381() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16), VBFixedString(16)> Public RC382() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8), VBFixedString(8)> Public RC391() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16), VBFixedString(16)> Public RC392() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8), VBFixedString(8)> Public RC401() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16), VBFixedString(16)> Public RC402() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8), VBFixedString(8)> Public RC411() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16), VBFixedString(16)> Public RC412() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8), VBFixedString(8)> Public RC421() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16), VBFixedString(16)> Public RC422() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8), VBFixedString(8)> Public RC431() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16), VBFixedString(16)> Public RC432() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8), VBFixedString(8)> Public RC441() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16), VBFixedString(16)> Public RC442() As Char
        ''' <summary>
        ''' Pair 46 has its field at 1 + 45 × 24 = 1081 and its description at 1089 to 1104.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8), VBFixedString(8)> Public RC451() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16), VBFixedString(16)> Public RC452() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8), VBFixedString(8)> Public RC461() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16), VBFixedString(16)> Public RC462() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8), VBFixedString(8)> Public RC471() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16), VBFixedString(16)> Public RC472() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8), VBFixedString(8)> Public RC481() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16), VBFixedString(16)> Public RC482() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8), VBFixedString(8)> Public RC491() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16), VBFixedString(16)> Public RC492() As Char
        ''' <summary>
        ''' Pair 50 has its field at 1 + 49 × 24 = 1177 and its description at 1185 to 1200.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8), VBFixedString(8)> Public RC501() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16), VBFixedString(16)> Public RC502() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8), VBFixedString(8)> Public RC511() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16), VBFixedString(16)> Public RC512() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8), VBFixedString(8)> Public RC521() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16), VBFixedString(16)> Public RC522() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8), VBFixedString(8)> Public RC531() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16), VBFixedString(16)> Public RC532() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8), VBFixedString(8)> Public RC541() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16), VBFixedString(16)> Public RC542() As Char
        ''' <summary>
        ''' Pair 56 has its field at 1 + 55 × 24 = 1321 and its description at 1329 to 1344.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8), VBFixedString(8)> Public RC551() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16), VBFixedString(16)> Public RC552() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8), VBFixedString(8)> Public RC561() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16), VBFixedString(16)> Public RC562() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8), VBFixedString(8)> Public RC571() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16), VBFixedString(16)> Public RC572() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8), VBFixedString(8)> Public RC581() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16), VBFixedString(16)> Public RC582() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8), VBFixedString(8)> Public RC591() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16), VBFixedString(16)> Public RC592() As Char
        ''' <summary>
        ''' Pair 60 has its field at 1 + 59 × 24 = 1417 and its description at 1425 to 1440.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8), VBFixedString(8)> Public RC601() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16), VBFixedString(16)> Public RC602() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8), VBFixedString(8)> Public RC611() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16), VBFixedString(16)> Public RC612() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8), VBFixedString(8)> Public RC621() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16), VBFixedString(16)> Public RC622() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8), VBFixedString(8)> Public RC631() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16), VBFixedString(16)> Public RC632() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8), VBFixedString(8)> Public RC641() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16), VBFixedString(16)> Public RC642() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8), VBFixedString(8)> Public RC651() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16), VBFixedString(16)> Public RC652() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8), VBFixedString(8)> Public RC661() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16), VBFixedString(16)> Public RC662() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8), VBFixedString(8)> Public RC671() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16), VBFixedString(16)> Public RC672() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8), VBFixedString(8)> Public RC681() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16), VBFixedString(16)> Public RC682() As Char
        ''' <summary>
        ''' Pair 69 has its field at 1 + 68 × 24 = 1633 and its description at 1641 to 1656. That
        ''' leaves exactly one pair of 24 characters before the filler.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8), VBFixedString(8)> Public RC691() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16), VBFixedString(16)> Public RC692() As Char
        ''' <summary>
        ''' Pair 70 is the last. Its field is at 1 + 69 × 24 = 1657 and its description at 1665,
        ''' ending at 1680. Adding a pair 71 would push the filler, control character and line
        ''' ending 24 characters later.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8), VBFixedString(8)> Public RC701() As Char
        ''' <summary>
        ''' The total checks out as the leading character plus all pairs plus the tail: 1 + 70 × 24
        ''' + 116 + 1 + 2 = 1 + 1680 + 119 = 1800. Any change to a length above has to be balanced
        ''' in the filler to keep that sum.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16), VBFixedString(16)> Public RC702() As Char
        ''' <summary>
        ''' Offsets 1681 to 1796. The 116 filler characters bring the record to its fixed length of
        ''' 1800. If the pair count changes, this size must change by the opposite amount to keep
        ''' that length.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=116), VBFixedString(116)> Public RCFille() As Char
        ''' <summary>
        ''' Offset 1797, the single control character, just before the line ending.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1), VBFixedString(1)> Public RCCont() As Char
        ''' <summary>
        ''' Offsets 1798 and 1799 hold the two-character line ending. It is part of the record, so
        ''' each record ends one text line and the next record starts exactly 1800 characters
        ''' further on.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2), VBFixedString(2)> Public RCLF() As Char
    End Structure
End Module
