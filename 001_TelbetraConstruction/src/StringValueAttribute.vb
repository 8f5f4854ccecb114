' Attribute that carries one string fixed at construction; ToString returns that string, and
' passing Nothing to the constructor leaves Value as Nothing.
Imports System

Public Class StringValueAttribute
  Inherits Attribute

#Region "Ctors"

  Public Sub New(value As String)
    Me.Value = value
  End Sub

#End Region

#Region "Properties"

  Private m_Value As String = String.Empty
  Public Property Value As String
    Get
      Return Me.m_Value
    End Get
    Private Set(value As String)
      Me.m_Value = value
    End Set
  End Property

#End Region

#Region "Methods"

  Public Overrides Function ToString() As String
    Return Me.Value
  End Function

#End Region

End Class
