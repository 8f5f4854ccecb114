' Holds one byte array, EBADefK3T, with no serialization or cloning. It starts as Nothing, and the
' property stores and returns the caller's array reference itself, so changes made through either
' side show up in both.
Option Strict On
Imports System
Imports Telbetra.Framework
Imports Telbetra.Framework.Interop.Btrieve
Imports Telbetra.Framework.IO
Imports Telbetra.Construction.Types

Namespace Types


#Region "TfeldK3Tec"
    ''' <summary>
    ''' Verbindungs ELEMENT
    ''' </summary>
    Public Class TfeldK3Tec


#Region "Construction"

        ''' <summary>
        ''' Konstruktor
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub

#End Region

#Region "standard properties"

        Private m_EBADefK3T() As Byte
        Public Property EBADefK3T() As Byte()
            Get
                Return m_EBADefK3T
            End Get
            Set(ByVal value As Byte())
                m_EBADefK3T = value
            End Set
        End Property


#End Region

    End Class


#End Region

End Namespace
