' Declares exports of the native NivFG.dll so managed code can call them as ordinary Subs. Every
' parameter is ByRef, so the DLL receives addresses and can hand results back only by writing into
' the caller's variables and strings. None of the declarations returns a value.
Imports System.Runtime.InteropServices
''' <summary>
''' The empty Sub bodies never run: DllImport binds each one to the named export. ExactSpelling
''' makes the runtime look up only that exact name, with no A or W suffix added.
''' </summary>
Module modNivFG

    'Allgemeine Funktionen aus NivFG
    <DllImport("NivFG.dll", EntryPoint:="_VERS@4", SetLastError:=True, CharSet:=CharSet.Ansi, ExactSpelling:=True)>
    Public Sub GetDllVersion(ByRef vers As Integer) ' Gibt die Versionsnummer der DLL zurück. Zzt: 1.0
    End Sub
    <DllImport("NivFG.dll", EntryPoint:="_NLAND@4", SetLastError:=True, CharSet:=CharSet.Ansi, ExactSpelling:=True)>
    Public Sub GetAnzahlLaender(ByRef nLand As Integer) ' Gibt die Anzahl an vorhandenen Ländern zurück.
    End Sub
    <DllImport("NivFG.dll", EntryPoint:="_KLAND@4", SetLastError:=True, CharSet:=CharSet.Ansi, ExactSpelling:=True)>
    Public Sub GetLaenderkennungen(ByRef Laender As Integer) 'Gibt die Landeskennungen zurück.
    End Sub
    <DllImport("NivFG.dll", EntryPoint:="_ILAND@12", SetLastError:=True, CharSet:=CharSet.Ansi, ExactSpelling:=True)>
    Public Sub GetInfoLand(ByRef Land As Integer, <MarshalAs(UnmanagedType.VBByRefStr)> ByRef Info As String, ByRef lrtn As Integer) 'Gibt für die Landekennung Informationen über das Land zurück
    End Sub
    <DllImport("NivFG.dll", EntryPoint:="_KWSTR@12", SetLastError:=True, CharSet:=CharSet.Ansi, ExactSpelling:=True)>
    Public Sub GetOrdnungenLand(ByRef Land As Integer, <MarshalAs(UnmanagedType.VBByRefStr)> ByRef Info As String, ByRef lrtn As Integer) 'Gibt für eine Landeskennung die verfügbaren Ordnungen und Klassengrenzen zurück.
    End Sub
    <DllImport("NivFG.dll", EntryPoint:="_FWSTR@16", SetLastError:=True, CharSet:=CharSet.Ansi, ExactSpelling:=True)>
    Public Sub GetFormelZS(ByRef Land As Integer, ByRef Ordnung As Integer, <MarshalAs(UnmanagedType.VBByRefStr)> ByRef Info As String, ByRef lrtn As Integer)
    End Sub
    <DllImport("NivFG.dll", EntryPoint:="_FWDH@16", SetLastError:=True, CharSet:=CharSet.Ansi, ExactSpelling:=True)>
    Public Sub GetFormelZH(ByRef Land As Integer, ByRef Ordnung As Integer, <MarshalAs(UnmanagedType.VBByRefStr)> ByRef Info As String, ByRef lrtn As Integer)
    End Sub
    <DllImport("NivFG.dll", EntryPoint:="_FWSCHL@16", SetLastError:=True, CharSet:=CharSet.Ansi, ExactSpelling:=True)>
    Public Sub GetFormelZU(ByRef Land As Integer, ByRef Ordnung As Integer, <MarshalAs(UnmanagedType.VBByRefStr)> ByRef Info As String, ByRef lrtn As Integer)
    End Sub
    ''' <summary>
    ''' Doubles are also passed by address, so each counts 4 bytes in the suffix: 6 × 4 = 24.
    ''' </summary>
    <DllImport("NivFG.dll", EntryPoint:="_WSTR@24", SetLastError:=True, CharSet:=CharSet.Ansi, ExactSpelling:=True)>
    Public Sub ZulWiderspruchStrecke(ByRef Land As Integer, ByRef Ordnung As Integer, ByRef s As Double, ByRef zsu As Double, ByRef zso As Double, ByRef lrtn As Integer)
    End Sub
    <DllImport("NivFG.dll", EntryPoint:="_WSCH@24", SetLastError:=True, CharSet:=CharSet.Ansi, ExactSpelling:=True)>
    Public Sub ZulWiderspruchSchleife(ByRef Land As Integer, ByRef Ordnung As Integer, ByRef u As Double, ByRef fgu As Double, ByRef fgo As Double, ByRef lrtn As Integer)
    End Sub
    <DllImport("NivFG.dll", EntryPoint:="_WDH@24", SetLastError:=True, CharSet:=CharSet.Ansi, ExactSpelling:=True)>
    Public Sub ZulWiderspruchDh(ByRef Land As Integer, ByRef Ordnung As Integer, ByRef s As Double, ByRef fgu As Double, ByRef fgo As Double, ByRef lrtn As Integer)
    End Sub
    <DllImport("NivFG.dll", EntryPoint:="_ISWSTR@28", SetLastError:=True, CharSet:=CharSet.Ansi, ExactSpelling:=True)>
    Public Sub IsZulWiderspruchStrecke(ByRef ws As Double, ByRef Land As Integer, ByRef Ordnung As Integer, ByRef s As Double, ByRef zsu As Double, ByRef zso As Double, ByRef lrtn As Integer)
    End Sub
End Module
