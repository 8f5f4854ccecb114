' Holds five Int16 values, iGesamt plus the pairs iEwVon/iEwBis and iDbVon/iDbBis, as plain
' read-write properties with no checks, and can copy itself through ISimpleCloneable. Any Int16 is
' accepted, including negatives and a pair whose first value is larger than its second. There is
' no serialization here, so these values leave the object only through the getters or Clone.
Option Strict On
Imports System
Imports Telbetra.Framework
Imports Telbetra.Framework.IO
Imports Telbetra.Construction.Text

Namespace Types

    ''' <summary>
    ''' Klasse, um einen Zähler  und Bereich, der für Def. oder Teile hochzählt, abzuspeichern.
    ''' </summary>
    Public NotInheritable Class Tewdbsyszaehler
        Implements ISimpleCloneable(Of Tewdbsyszaehler)

#Region "Construction"

        ''' <summary>
        ''' Konstruktor
        ''' </summary>
        Sub New()
            MyBase.New()

        End Sub

#End Region

#Region "standard properties"

        ''' <summary>
        ''' Each backing field defaults to 0, so a new instance reports 0 for all five values until
        ''' they are set.
        ''' </summary>
        Private m_iGesamt As Int16
        Public Property iGesamt() As Int16
            Get
                Return m_iGesamt
            End Get
            Set(ByVal value As Int16)
                m_iGesamt = value
            End Set
        End Property

        Private m_iEwVon As Int16
        Public Property iEwVon() As Int16
            Get
                Return m_iEwVon
            End Get
            Set(ByVal value As Int16)
                m_iEwVon = value
            End Set
        End Property

        Private m_iEwBis As Int16
        Public Property iEwBis() As Int16
            Get
                Return m_iEwBis
            End Get
            Set(ByVal value As Int16)
                m_iEwBis = value
            End Set
        End Property

        Private m_iDbVon As Int16
        Public Property iDbVon() As Int16
            Get
                Return m_iDbVon
            End Get
            Set(ByVal value As Int16)
                m_iDbVon = value
            End Set
        End Property

        Private m_iDbBis As Int16
        Public Property iDbBis() As Int16
            Get
                Return m_iDbBis
            End Get
            Set(ByVal value As Int16)
                m_iDbBis = value
            End Set
        End Property

#End Region

#Region "non standard properties"

#End Region

#Region "Methods"


        ''' <summary>
        ''' Copies all five fields; since each is an Int16 value type, the copy shares nothing with
        ''' the source, and later changes to either object do not affect the other.
        ''' </summary>
        Public Function Clone() As Tewdbsyszaehler Implements ISimpleCloneable(Of Tewdbsyszaehler).Clone
            Dim t_Clone As New Tewdbsyszaehler() With
                                               {.iGesamt = iGesamt,
                                                .iEwVon = iEwVon,
                                                .iEwBis = iEwBis,
                                                .iDbVon = iDbVon,
                                                .iDbBis = iDbBis
                                               }

            Return t_Clone
        End Function

#End Region

    End Class
End Namespace
