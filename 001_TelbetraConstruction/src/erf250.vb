' Declares private constants for the partial module erf250: a module number with a derived ID,
' single-bit position flags that combine into a mask, and small Short codes for three two-way
' choices (blind or fly screen, cleanup variant, axis assignment).
Option Strict Off
Option Explicit On

Imports System.Data.SqlClient
Imports Telbetra.Construction.Gateways
Imports Telbetra.Framework.ApplicationServices
Imports System.Text.RegularExpressions.Regex
Imports Telbetra.Framework.Interop.Win32
Imports System.ServiceModel
Imports W3c.Soap
Imports Telbetra.Framework.Services.Tags
Imports Telbetra.Framework.Ipc.Serialization

Partial Public Module erf250

    Private Const klModul As Short = 6080
    ''' <summary>
    ''' The ID equals the module number times 1000: 6080 * 1000 = 6080000.
    ''' </summary>
    Private Const klModulID As Integer = 6080000

    ' '' ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' '' '' Lageangaben: 
    ' '' ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Const kiLageLinks As Byte = 1
    ''' <summary>
    ''' Each position value is a distinct power of two, so positions combine with Or; for example,
    ''' left plus top gives 1 Or 2 = 3.
    ''' </summary>
    Private Const kiLageOben As Byte = 2
    Private Const kiLageRechts As Byte = 4
    Private Const kiLageUnten As Byte = 8
    ''' <summary>
    ''' The value is 1 Or 2 Or 4 Or 8 = 15, with all four position bits set.
    ''' </summary>
    Private Const kiAlleLagen As Byte = 15
    ' '' ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' '' '' Konstanten für das Kennzeichen Jalousie/Fliegengitter (bei Gruppen mit 3-stelliger Konstruktionart)
    ' '' ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Const kiJalousie As Short = 1
    Private Const kiFliegengitter As Short = 2
    ' '' ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' '' '' Konstanten für die verschiedenen Bereinigungsvarianten
    ' '' ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Const kiBereinigeStandard As Short = 1
    ''' <summary>
    ''' The two variants are told apart only by the values 1 and 2.
    ''' </summary>
    Private Const kiBereinigeNichtZugeordnete As Short = 2
    ' '' ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' '' '' Konstanten für das Kennzeichen IV- Achsenbelegung
    ' '' ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Const kiIverbindung As Short = 1
    ''' <summary>
    ''' The two connection kinds are distinct Short codes, 1 and 2.
    ''' </summary>
    Private Const kiAverbindung As Short = 2

End Module
