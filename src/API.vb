Imports System.Runtime.InteropServices

''' <summary>
''' The OSVERSIONINFOEXA structure that GetVersionEx fills. OSVersionInfoSize must hold its size
''' before the call.
''' </summary>
<StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Ansi)> _
Public Structure OSVersionInfo
    Public OSVersionInfoSize As Integer
    Public majorVersion As Integer
    Public minorVersion As Integer
    Public buildNumber As Integer
    Public platformId As Integer
    <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=128)> Public csDVersion As String
    Public ServicePackMajor As Short
    Public ServicePackMinor As Short
    Public SuiteMask As Short
    Public ProductType As Byte
    Public Reserved As Byte
End Structure

Public Class API
    Public Declare Function GetVersionEx Lib "kernel32" Alias "GetVersionExA" (ByRef lpVersionInformation As OSVersionInfo) As Boolean
End Class
