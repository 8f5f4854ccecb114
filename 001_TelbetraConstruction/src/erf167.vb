' Declares two module-private numeric constants for erf167.
Imports System.Math
Imports Telbetra.Framework.Interop.Btrieve
Imports System.Reflection

Partial Public Module erf167

    Const klModul As Short = 6050
    ''' <summary>
    ''' Equals klModul times 1000: 6050 × 1000 = 6050000.
    ''' </summary>
    Const klModulID As Integer = 6050000

End Module
