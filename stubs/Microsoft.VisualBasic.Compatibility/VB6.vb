' Stand-in for Microsoft.VisualBasic.Compatibility (the VB6 compatibility library), which is not
' to be had here: only the members that the program calls.
Namespace Microsoft.VisualBasic.Compatibility.VB6

    ''' <summary>A string that always holds MaxChars characters, cut or padded with spaces.</summary>
    Public Class FixedLengthString
        Private ReadOnly m_MaxChars As Integer
        Private m_Value As String

        Public Sub New(ByVal MaxChars As Integer)
            m_MaxChars = MaxChars
            Value = ""
        End Sub

        Public Property Value() As String
            Get
                Return m_Value
            End Get
            Set(ByVal Value As String)
                m_Value = Left(Value & Space(m_MaxChars), m_MaxChars)
            End Set
        End Property
    End Class

    Public Module Support
        ''' <summary>The folder of the running program, without a closing separator.</summary>
        Public Function GetPath() As String
            Return System.AppDomain.CurrentDomain.BaseDirectory.TrimEnd(System.IO.Path.DirectorySeparatorChar)
        End Function
    End Module

End Namespace
