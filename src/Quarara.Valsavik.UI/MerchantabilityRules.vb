Imports System.Runtime.InteropServices

''' <summary>
''' Merchantability rules handed to the volume library with VOLLIBVB. The fields keep the
''' library's order (two integers, eleven reals, one character), so the structure is passed as
''' one block by reference.
''' </summary>
<StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Ansi)>
Public Structure MerchantabilityRules

    Public evod As Integer
    Public opt As Integer
    Public maxlen As Single
    Public minlen As Single
    Public minlent As Single
    Public merchl As Single
    Public mtopp As Single
    Public mtops As Single
    Public stump As Single
    Public trim As Single
    Public btr As Single
    Public dbhtbh As Single
    Public minbfd As Single
    Public cor As Char

End Structure
