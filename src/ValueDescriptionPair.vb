' Pairs a value with a description set once by the constructor; ToString returns the description,
' so converting a pair to text shows the description instead of the value.
Option Strict On
Option Explicit On


Public Class ValueDescriptionPair
    Private m_Value As Object
    Private m_Description As String
    Public ReadOnly Property Value As Object
        Get
            Return m_Value
        End Get
    End Property

    Public ReadOnly Property Description As String
        Get
            Return m_Description
        End Get
    End Property
    Public Sub New(NewValue As Object, NewDescription As String)
        m_Value = NewValue
        m_Description = NewDescription
    End Sub
    ''' <summary>
    ''' Returns Nothing when the pair was built with a Nothing description.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return m_Description
    End Function

End Class
