' Holds one record of mixed Char, Short and Single members plus three fixed-length arrays (5
' Shorts, 2 Singles and 6 Shorts). The class supports Clone only and has no byte conversion. Each
' array is allocated together with the instance and only ever overwritten in place. The setters
' therefore enforce the lengths, and Clone copies element by element into the new instance's own
' arrays.
Option Compare Binary
Option Explicit On
Option Infer On
Option Strict On

Imports Telbetra.Framework

Namespace Types

    Public NotInheritable Class Trahmenupdate
        Implements ISimpleCloneable(Of Trahmenupdate)

        ''' <summary>
        ''' Passes each of the three arrays to Utility.Initialize with a zero of its element type;
        ''' CShort(0) supplies a Short zero to match the two Short arrays.
        ''' </summary>
        Public Sub New()
            Utility.Initialize(Me.vptr, CShort(0))
            Utility.Initialize(Me.eEinstAlu, 0.0F)
            Utility.Initialize(Me.ptr, CShort(0))
        End Sub

        Public Property typ() As Char
        Public Property idnr1() As Short
        Public Property idnr2() As Char
        Public Property idnr3() As Char
        Public Property ebvon() As Char
        Public Property ebbis() As Char
        Public Property vbreite() As Single
        ''' <summary>
        ''' Five slots, indices 0 to 4.
        ''' </summary>
        Private m_vptr(0 To (5 - 1)) As Short
        ''' <summary>
        ''' The setter accepts only a non-Nothing array of exactly 5 elements and copies its values
        ''' in. A 6-element array throws ArgumentOutOfRangeException, and Nothing throws
        ''' ArgumentNullException. The getter returns the live array, so element writes through it
        ''' change this object.
        ''' </summary>
        Public Property vptr() As Short()
            Get
                Return m_vptr
            End Get
            Set
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If

                If (Me.m_vptr.Length <> value.Length) Then
                    Throw New ArgumentOutOfRangeException("value")
                End If

                Array.Copy(value, Me.m_vptr, value.Length)
            End Set
        End Property
        Public Property iChange() As Short
        Public Property chbyte() As Char
        Public Property breite() As Single
        Public Property eKorrEinstBes() As Single
        Public Property eKorrEinstStd() As Single
        Public Property eDicke() As Single
        ''' <summary>
        ''' Two slots, indices 0 and 1. The setter below applies the same null and length checks, so
        ''' only a 2-element array is accepted.
        ''' </summary>
        Private m_eEinstAlu(0 To (2 - 1)) As Single
        Public Property eEinstAlu() As Single()
            Get
                Return m_eEinstAlu
            End Get
            Set
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If

                If (Me.m_eEinstAlu.Length <> value.Length) Then
                    Throw New ArgumentOutOfRangeException("value")
                End If

                Array.Copy(value, Me.m_eEinstAlu, value.Length)
            End Set
        End Property
        ''' <summary>
        ''' Six slots, indices 0 to 5. Its setter accepts only 6-element arrays and copies their
        ''' values into this store.
        ''' </summary>
        Private m_ptr(0 To (6 - 1)) As Short
        Public Property ptr() As Short()
            Get
                Return m_ptr
            End Get
            Set
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If

                If (Me.m_ptr.Length <> value.Length) Then
                    Throw New ArgumentOutOfRangeException("value")
                End If

                Array.Copy(value, Me.m_ptr, value.Length)
            End Set
        End Property
        Public Property segm() As Short
        Public Property bldrunten() As Char
        Public Property fbptr() As Short

#Region " ISimpleCloneable - Methoden "

        ''' <summary>
        ''' Copies the scalar members by assignment and the three arrays with Array.Copy into the
        ''' arrays the new instance already owns, so the clone shares no array with the original.
        ''' </summary>
        Public Function Clone() As Trahmenupdate Implements ISimpleCloneable(Of Trahmenupdate).Clone
            ' #Inv: Definitions-Hilfselement
            Dim result As Trahmenupdate = New Trahmenupdate()

            ' typ
            result.typ = Me.typ
            ' idnr1
            result.idnr1 = Me.idnr1
            ' idnr2
            result.idnr2 = Me.idnr2
            ' idnr3
            result.idnr3 = Me.idnr3
            ' ebvon
            result.ebvon = Me.ebvon
            ' ebbis
            result.ebbis = Me.ebbis
            ' vbreite
            result.vbreite = Me.vbreite
            ' vptr
            Array.Copy(Me.vptr, result.vptr, Me.vptr.Length)
            ' iChange
            result.iChange = Me.iChange
            ' chbyte
            result.chbyte = Me.chbyte
            ' breite
            result.breite = Me.breite
            ' eKorrEinstBes
            result.eKorrEinstBes = Me.eKorrEinstBes
            ' eKorrEinstStd
            result.eKorrEinstStd = Me.eKorrEinstStd
            ' eDicke
            result.eDicke = Me.eDicke
            ' eEinstAlu
            Array.Copy(Me.eEinstAlu, result.eEinstAlu, Me.eEinstAlu.Length)
            ' ptr
            Array.Copy(Me.ptr, result.ptr, Me.ptr.Length)
            ' segm
            result.segm = Me.segm
            ' bldrunten
            result.bldrunten = Me.bldrunten
            ' fbptr
            result.fbptr = Me.fbptr

            ' #Inv: Rückgabe als Clone...
            Clone = result
        End Function

#End Region ' #Region " ISimpleCloneable - Methoden "

    End Class

End Namespace
