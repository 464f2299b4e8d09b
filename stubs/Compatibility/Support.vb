' Stand-in for the VB6 compatibility library (Microsoft.VisualBasic.Compatibility), which is not to
' be had here: only the members that the program calls, written from its callers.
Namespace Microsoft.VisualBasic.Compatibility.VB6

    ''' <summary>
    ''' The VB6 support functions that the program calls as VB6.X.
    ''' </summary>
    Public Module Support

        ''' <summary>
        ''' The screen's real resolution in dots per inch, read once.
        ''' </summary>
        Private ReadOnly s_dpi As SizeF = ScreenDpi()

        Private Function ScreenDpi() As SizeF
            Using g As Graphics = Graphics.FromHwnd(IntPtr.Zero)
                Return New SizeF(g.DpiX, g.DpiY)
            End Using
        End Function

        ' One inch is 1440 twips.
        Public Function TwipsPerPixelX() As Single
            Return 1440 / s_dpi.Width
        End Function

        Public Function TwipsPerPixelY() As Single
            Return 1440 / s_dpi.Height
        End Function

        Public Function TwipsToPixelsX(ByVal X As Double) As Double
            Return X / TwipsPerPixelX()
        End Function

        Public Function TwipsToPixelsY(ByVal Y As Double) As Double
            Return Y / TwipsPerPixelY()
        End Function

        Public Function PixelsToTwipsX(ByVal X As Double) As Double
            Return X * TwipsPerPixelX()
        End Function

        Public Function PixelsToTwipsY(ByVal Y As Double) As Double
            Return Y * TwipsPerPixelY()
        End Function

        ''' <summary>
        ''' VB6's Format reads m and mm as the month where no hour comes before them, as in every
        ''' format the program passes; .NET writes the month as M.
        ''' </summary>
        Public Function Format(ByVal Expression As Object, Optional ByVal Style As String = "") As String
            Return Strings.Format(Expression, Style.Replace("m", "M"))
        End Function

    End Module

    ''' <summary>
    ''' A string that always holds Length characters: a shorter value is padded with spaces, a
    ''' longer one is cut.
    ''' </summary>
    Public Class FixedLengthString
        Private ReadOnly m_length As Integer
        Private m_value As String

        Public Sub New(ByVal Length As Integer)
            m_length = Length
            Value = ""
        End Sub

        Public Property Value() As String
            Get
                Return m_value
            End Get
            Set(ByVal text As String)
                m_value = Strings.Left(text & Space(m_length), m_length)
            End Set
        End Property
    End Class

End Namespace
