' Holds a text style's name, font and height, where the height it reports depends on a scale
' factor unless the height is marked fixed. dHoehe returns the stored height scaled by
' dSkalierung, while dHoeheOrig returns it raw. Both setters write the same unscaled field. Clone
' copies the fields directly, so the stored values move over unchanged.
Imports Telbetra.Framework

Namespace Types
	Public NotInheritable Class DarstParamK3TecTextStyle
		Implements ISimpleCloneable(Of DarstParamK3TecTextStyle)

#Region "Eigenschaften"

        Private m_sName As String
        ''' <summary>Name des Textstyles</summary>
        Public Property sName() As String
            Get
                Return m_sName
            End Get
            Set(value As String)
                m_sName = value
            End Set
        End Property

        Private m_sFont As String
        ''' <summary>Eingestellte Font</summary>
        Public Property sFont() As String
            Get
                Return m_sFont
            End Get
            Set(value As String)
                m_sFont = value
            End Set
        End Property

        Private m_dHoehe As Double
        ''' <summary>
        ''' Höhe des Beschriftungstextes (mm)<para/>
        ''' Die Höhe wird mit der Skalierung multipliziert, wenn der Punkt <see cref="bHoeheIstFest"/> nicht gesetzt ist.
        ''' </summary>
        Public Property dHoehe() As Double
            Get
                ' For example, with a stored 2.5 and a scale of 2.0, this returns 5.0, or 2.5 if
                ' bHoeheIstFest is set. Writing the result back through dHoehe would store 5.0 and
                ' scale it again.
                If Me.bHoeheIstFest Then
                    Return Me.m_dHoehe
                Else
                    Return Me.m_dHoehe * Me.m_dSkalierung
                End If
            End Get
            Set(value As Double)
                Me.m_dHoehe = value
            End Set
        End Property

        ''' <summary>
        ''' Reads and writes the same field as dHoehe but never applies the scale, so it round-trips
        ''' the stored value.
        ''' </summary>
        Public Property dHoeheOrig() As Double
            Get
                Return Me.m_dHoehe
            End Get
            Set(value As Double)
                Me.m_dHoehe = value
            End Set
        End Property

        ''' <summary>
        ''' The scale starts at 1.0, so a new style reports its raw height until a scale is set.
        ''' </summary>
        Private m_dSkalierung As Double = 1.0
        ''' <summary>
        ''' Skalierung für die Höhe
        ''' </summary>
        Public Property dSkalierung() As Double
            Get
                Return m_dSkalierung
            End Get
            Set(value As Double)
                m_dSkalierung = value
            End Set
        End Property

        Private m_bHoeheIstFest As Boolean
        ''' <summary>
        ''' Höhe ignoriert Skalierung
        ''' </summary>
        Public Property bHoeheIstFest() As Boolean
            Get
                Return m_bHoeheIstFest
            End Get
            Set(value As Boolean)
                m_bHoeheIstFest = value
            End Set
        End Property

#End Region 'Eigenschaften

#Region "Methoden"

        ''' <summary>Erweitert: Deep-Clone</summary>
        Public Function Clone() As DarstParamK3TecTextStyle Implements ISimpleCloneable(Of DarstParamK3TecTextStyle).Clone

            ' The clone's fields are assigned directly rather than through dHoehe, so the clone
            ' receives the unscaled height and its own scale rather than a pre-multiplied value.
            Return New DarstParamK3TecTextStyle With {
                .m_sName = Me.m_sName,
                .m_sFont = Me.m_sFont,
                .m_dHoehe = Me.m_dHoehe,
                .m_dSkalierung = Me.m_dSkalierung,
                .m_bHoeheIstFest = Me.m_bHoeheIstFest
            }

        End Function

#End Region 'Methoden

    End Class

End Namespace
