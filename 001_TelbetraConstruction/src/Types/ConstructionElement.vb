' Holds a set of counters, type codes and flags, and composes several of them into an identifier
' string through sKantenId. The iAktKantenNr setter removes one offset of 1000, 2000 or 3000
' before storing the value. Clone copies each of the eleven properties into a new instance.
Imports Telbetra.Framework

Namespace Types
    Public Class ConstructionElement
        Implements ISimpleCloneable(Of ConstructionElement)

#Region "Eigenschaften"
        Public Property sKantenTyp As String = Nothing
        Public Property sKopplungsSystem As String = Nothing
        Public Property iSprossenTyp As Short = 0
        Public Property iDurchlauf As Short
        Public Property iAktBlendrahmenNr As Short = 1
        Public Property iAktFeldNr As Short = 1
        Public Property iAktKantenNr As Short
            Get
                Return m_iAktKantenNr
            End Get
            Set(value As Short)

                ' Kantenblende
                If value > 3000 Then
                    value = value - 3000
                    ' Sprosse
                ElseIf value > 2000 Then
                    value = value - 2000
                    ' Zuordnung
                ElseIf value > 1000 Then
                    value = value - 1000
                End If

                m_iAktKantenNr = value

            End Set
        End Property
        ''' <summary>
        ''' The field starts at 1, like iAktBlendrahmenNr and iAktFeldNr.
        ''' </summary>
        Private m_iAktKantenNr As Short = 1
        Public Property iLageLR As Short
        Public Property iLageIA As Short
        Public Property iFixeLage As Short
        Public Property bIstBaugruppe As Boolean = False
        Public ReadOnly Property sKantenId As String
            Get
                ' Reading this property writes "?" into sKantenTyp when it is Nothing or empty, so
                ' the getter changes the object. With all defaults, the result is "?-1-1-1".
                If String.IsNullOrEmpty(Me.sKantenTyp) Then
                    Me.sKantenTyp = "?"
                End If
                Return Me.sKantenTyp & "-" & iAktBlendrahmenNr.ToString() & "-" & iAktFeldNr.ToString() & "-" & iAktKantenNr.ToString()
            End Get
        End Property
#End Region

        ''' <summary>
        ''' Clone
        ''' </summary>
        Public Function Clone() As ConstructionElement Implements ISimpleCloneable(Of ConstructionElement).Clone

            ' sKantenTyp is copied as it is, so a clone made before sKantenId is first read can
            ' still hold Nothing.
            Return New ConstructionElement With {
                .sKantenTyp = Me.sKantenTyp,
                .iSprossenTyp = Me.iSprossenTyp,
                .iDurchlauf = Me.iDurchlauf,
                .iAktBlendrahmenNr = Me.iAktBlendrahmenNr,
                .iAktFeldNr = Me.iAktFeldNr,
                .iAktKantenNr = Me.iAktKantenNr,
                .iLageLR = Me.iLageLR,
                .iLageIA = Me.iLageIA,
                .iFixeLage = Me.iFixeLage,
                .bIstBaugruppe = Me.bIstBaugruppe,
                .sKopplungsSystem = Me.sKopplungsSystem
            }

        End Function
    End Class
End Namespace
