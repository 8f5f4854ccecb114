Option Strict On
Option Explicit On
Option Infer Off

Imports Telbetra.Framework.IO

Namespace Types
    ''' <summary>
    ''' Same four-field shape as NichtGeteilteAufdopplung, with iTnr in place of iPnr. This type
    ''' only implements cloning and has no byte form or Version.
    ''' </summary>
    Public NotInheritable Class NichtGeteilterEinleger
        Implements ISimpleCloneable(Of NichtGeteilterEinleger)

#Region " Fields "

#Region " Felder "

        ''' <summary>
        ''' The four Short fields start at zero, so a new instance holds zeros until the properties
        ''' are set.
        ''' </summary>
        Private m_iIdx As Short
        Private m_iSchicht As Short
        Private m_iTnr As Short
        Private m_iTeilNr As Short

#End Region

#End Region

#Region " Constructors "

        ''' <summary>
        ''' Creates an instance with every field at zero, which lets Clone fill the fields
        ''' afterwards through an object initializer.
        ''' </summary>
        Public Sub New()
        End Sub

#End Region

#Region " Properties "

        ''' <summary>
        ''' Each property stores and returns its field unchecked, so any Short value is accepted,
        ''' including zero and negative numbers.
        ''' </summary>
        Public Property iIdx() As Short
            Get
                Return m_iIdx
            End Get
            Set(ByVal value As Short)
                m_iIdx = value
            End Set
        End Property

        Public Property iSchicht() As Short
            Get
                Return m_iSchicht
            End Get
            Set(ByVal value As Short)
                m_iSchicht = value
            End Set
        End Property

        ''' <summary>
        ''' This field takes the place that iPnr holds in the related type described above.
        ''' </summary>
        Public Property iTnr() As Short
            Get
                Return m_iTnr
            End Get
            Set(ByVal value As Short)
                m_iTnr = value
            End Set
        End Property

        Public Property iTeilNr() As Short
            Get
                Return m_iTeilNr
            End Get
            Set(ByVal value As Short)
                m_iTeilNr = value
            End Set
        End Property


#End Region

#Region " Methods "

        ''' <summary>
        ''' The copy is built through the public setters rather than the fields, so any logic later
        ''' added to a setter also applies when cloning.
        ''' </summary>
        Public Function Clone() As NichtGeteilterEinleger Implements ISimpleCloneable(Of NichtGeteilterEinleger).Clone
            ' Only value-type fields, so the copy shares nothing with this instance.
            Return New NichtGeteilterEinleger() With {.iIdx = Me.iIdx, .iSchicht = Me.iSchicht, .iTnr = Me.iTnr, .iTeilNr = Me.iTeilNr}
        End Function

#End Region

    End Class

End Namespace
