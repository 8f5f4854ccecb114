Namespace Types

    ''' <summary>
    ''' Plain data holder with no byte layout or version, unlike the ITransformable records. Clone
    ''' is its only copy path.
    ''' </summary>
    <Serializable()>
    Public NotInheritable Class BasisDatenAusf : Implements ISimpleCloneable(Of BasisDatenAusf)

        ''' <summary>
        ''' Holds one record of fourteen independent values: six Short, three Byte, one Boolean and
        ''' four String fields, each reached through a property of the same name without the m_
        ''' prefix. No property reads or changes another, so values can be set in any order. The
        ''' only logic beyond plain storage is the Nothing check in the four String setters. Clone
        ''' builds a new record by passing every current value back through those setters.
        ''' </summary>
        Private m_iStdPtr As Short
        Private m_iTechKenn As Short
        Private m_iIdxVw As Short
        Private m_iFeldNr As Short
        Private m_iFeldSeite As Short
        Private m_iIdxVb As Short
        ''' <summary>
        ''' The three Byte fields can hold only 0 to 255, and the Short fields above only -32768 to
        ''' 32767. No setter here adds a narrower range of its own.
        ''' </summary>
        Private m_yDichtArt As Byte
        Private m_yLage As Byte
        Private m_yWinkel As Byte
        ''' <summary>
        ''' Like the numeric fields, which start at 0, this starts as False, so a new record with
        ''' nothing set has every non-string value at zero or False.
        ''' </summary>
        Private m_bZprofil As Boolean
        ''' <summary>
        ''' The four strings start as String.Empty and their setters reject Nothing, so they are
        ''' never Nothing. No length limit is kept, unlike the FixedString fields of BedienArtikel.
        ''' </summary>
        Private m_sProfArt As String = String.Empty
        Private m_sProfNr As String = String.Empty
        Private m_sProfVar As String = String.Empty
        Private m_sFormel As String = String.Empty

        ''' <summary>
        ''' Like every numeric property here, the setter stores the value as given, so a negative
        ''' value such as -1 is kept unchanged.
        ''' </summary>
        Public Property iStdPtr As Short
            Get
                Return Me.m_iStdPtr
            End Get
            Set(value As Short)
                Me.m_iStdPtr = value
            End Set
        End Property

        Public Property iTechKenn As Short
            Get
                Return Me.m_iTechKenn
            End Get
            Set(value As Short)
                Me.m_iTechKenn = value
            End Set
        End Property

        Public Property iIdxVw As Short
            Get
                Return Me.m_iIdxVw
            End Get
            Set(value As Short)
                Me.m_iIdxVw = value
            End Set
        End Property

        Public Property iFeldNr As Short
            Get
                Return Me.m_iFeldNr
            End Get
            Set(value As Short)
                Me.m_iFeldNr = value
            End Set
        End Property

        Public Property iFeldSeite As Short
            Get
                Return Me.m_iFeldSeite
            End Get
            Set(value As Short)
                Me.m_iFeldSeite = value
            End Set
        End Property

        Public Property iIdxVb As Short
            Get
                Return Me.m_iIdxVb
            End Get
            Set(value As Short)
                Me.m_iIdxVb = value
            End Set
        End Property

        Public Property yDichtArt As Byte
            Get
                Return Me.m_yDichtArt
            End Get
            Set(value As Byte)
                Me.m_yDichtArt = value
            End Set
        End Property

        Public Property yLage As Byte
            Get
                Return Me.m_yLage
            End Get
            Set(value As Byte)
                Me.m_yLage = value
            End Set
        End Property

        Public Property yWinkel As Byte
            Get
                Return Me.m_yWinkel
            End Get
            Set(value As Byte)
                Me.m_yWinkel = value
            End Set
        End Property

        Public Property bZprofil As Boolean
            Get
                Return Me.m_bZprofil
            End Get
            Set(value As Boolean)
                Me.m_bZprofil = value
            End Set
        End Property

        ''' <summary>
        ''' The four String properties differ from the rest only by rejecting Nothing; an empty
        ''' string, whitespace or text of any length is stored as given.
        ''' </summary>
        Public Property sProfArt As String
            Get
                Return Me.m_sProfArt
            End Get
            Set(value As String)
                ' Nothing throws before the assignment, so the field keeps its earlier text and
                ' the record stays as it was.
                If value Is Nothing Then
                    Throw New System.ArgumentNullException("value")
                End If
                Me.m_sProfArt = value
            End Set
        End Property

        Public Property sProfNr As String
            Get
                Return Me.m_sProfNr
            End Get
            Set(value As String)
                If value Is Nothing Then
                    Throw New System.ArgumentNullException("value")
                End If
                Me.m_sProfNr = value
            End Set
        End Property

        Public Property sProfVar As String
            Get
                Return Me.m_sProfVar
            End Get
            Set(value As String)
                If value Is Nothing Then
                    Throw New System.ArgumentNullException("value")
                End If
                Me.m_sProfVar = value
            End Set
        End Property

        Public Property sFormel As String
            Get
                Return Me.m_sFormel
            End Get
            Set(value As String)
                If value Is Nothing Then
                    Throw New System.ArgumentNullException("value")
                End If
                Me.m_sFormel = value
            End Set
        End Property

        ''' <summary>
        ''' Strings are immutable in .NET, so copying their references gives an independent record.
        ''' All other fields are value types.
        ''' </summary>
        Public Shadows Function Clone() As BasisDatenAusf Implements ISimpleCloneable(Of BasisDatenAusf).Clone
            ' Every value passes through the public setters, so the four Nothing checks run again.
            ' They cannot throw here because the getters return fields that are never Nothing.
            ' Since all fields are copied into a new object, setting a property on the clone
            ' afterwards does not change this record, and the reverse.
            Return New BasisDatenAusf With {
                .iStdPtr = Me.iStdPtr,
                .iTechKenn = Me.iTechKenn,
                .iIdxVw = Me.iIdxVw,
                .iFeldNr = Me.iFeldNr,
                .iFeldSeite = Me.iFeldSeite,
                .iIdxVb = Me.iIdxVb,
                .yDichtArt = Me.yDichtArt,
                .yLage = Me.yLage,
                .yWinkel = Me.yWinkel,
                .bZprofil = Me.bZprofil,
                .sProfArt = Me.sProfArt,
                .sProfNr = Me.sProfNr,
                .sProfVar = Me.sProfVar,
                .sFormel = Me.sFormel
            }
        End Function
    End Class

End Namespace
