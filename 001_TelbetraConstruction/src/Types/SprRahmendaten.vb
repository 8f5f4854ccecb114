' Stores a frame record made of two three-element Single arrays (ePx, ePy) and five scalar values,
' and can produce an independent copy of itself. The arrays are created once with the fields and
' never replaced. Their setters only copy into them, and Clone copies into the new instance's own
' arrays, so an original and its clone never share array storage. The getters return the stored
' arrays themselves, so writing to their elements changes this instance directly.
Namespace Types

    Public NotInheritable Class SprRahmendaten
        Implements ISimpleCloneable(Of SprRahmendaten)

#Region "Member"

        ''' <summary>
        ''' Declared with upper bound 2, so each coordinate array holds three elements (indices 0 to
        ''' 2), and the setters require exactly that length.
        ''' </summary>
        Private m_ePx(2) As Single
        Private m_ePy(2) As Single
        Private m_iAnsSnr As Short
        Private m_iKorrSeite As Short
        Private m_bOfwGr180 As Boolean
        Private m_sVerbArt As Char
        Private m_iVerbTyp As Byte

#End Region ' Member

#Region "Konstruktor"

        Public Sub New()
            ' Passes the stored arrays through the getters, so Utility.Initialize works on the
            ' same arrays the fields hold before any caller can reach them.
            Utility.Initialize(Of Single)(Me.ePx, 0.0!)
            Utility.Initialize(Of Single)(Me.ePy, 0.0!)
        End Sub

#End Region ' Konstruktor

#Region "Eigenschaften"

        Public Property ePx() As Single()
            Get
                Return Me.m_ePx
            End Get
            Set(ByVal value As Single())
                If (value Is Nothing) Then
                    Throw (New ArgumentNullException("value"))
                End If
                ' Only a three-element array passes; for example a two-element value throws
                ' ArgumentOutOfRangeException and leaves the stored coordinates unchanged, because
                ' the copy below is never reached.
                If (Me.m_ePx.Length <> value.Length) Then
                    Throw (New ArgumentOutOfRangeException("value"))
                End If

                ' Copies the elements rather than storing the reference, so later changes to the
                ' caller's array do not reach this instance.
                Array.Copy(value, Me.m_ePx, value.Length)
            End Set
        End Property

        Public Property ePy() As Single()
            Get
                Return Me.m_ePy
            End Get
            Set(ByVal value As Single())
                If (value Is Nothing) Then
                    Throw (New ArgumentNullException("value"))
                End If
                If (Me.m_ePy.Length <> value.Length) Then
                    Throw (New ArgumentOutOfRangeException("value"))
                End If

                Array.Copy(value, Me.m_ePy, value.Length)
            End Set
        End Property

        Public Property iAnsSnr() As Short
            Get
                Return Me.m_iAnsSnr
            End Get
            Set(ByVal value As Short)
                Me.m_iAnsSnr = value
            End Set
        End Property

        Public Property iKorrSeite() As Short
            Get
                Return Me.m_iKorrSeite
            End Get
            Set(ByVal value As Short)
                Me.m_iKorrSeite = value
            End Set
        End Property

        Public Property bOfwGr180() As Boolean
            Get
                Return Me.m_bOfwGr180
            End Get
            Set(ByVal value As Boolean)
                Me.m_bOfwGr180 = value
            End Set
        End Property

        Public Property sVerbArt() As Char
            Get
                Return Me.m_sVerbArt
            End Get
            Set(ByVal value As Char)
                Me.m_sVerbArt = value
            End Set
        End Property

        Public Property iVerbTyp() As Byte
            Get
                Return Me.m_iVerbTyp
            End Get
            Set(ByVal value As Byte)
                Me.m_iVerbTyp = value
            End Set
        End Property

#End Region ' Eigenschaften

#Region "Member von ISimpleCloneable"

        Public Function Clone() As SprRahmendaten Implements ISimpleCloneable(Of SprRahmendaten).Clone
            Dim data As New SprRahmendaten()

            ' Copies straight into the new instance's own arrays, bypassing the setters; both
            ' arrays have length three, so no length check is needed.
            Array.Copy(Me.ePx, data.ePx, Me.ePx.Length)
            Array.Copy(Me.ePy, data.ePy, Me.ePy.Length)

            data.iAnsSnr = Me.iAnsSnr
            data.iKorrSeite = Me.iKorrSeite
            data.bOfwGr180 = Me.bOfwGr180
            data.sVerbArt = Me.sVerbArt
            data.iVerbTyp = Me.iVerbTyp

            Return (data)
        End Function

#End Region ' Member von ISimpleCloneable

    End Class 'SprRahmendaten

End Namespace
