Imports System.Drawing
Imports Talmerel.BotDetect

''' <summary>
''' Helper class that randomly selects property values for a CAPTCHA object from .NET data types
''' </summary>
Public NotInheritable Class RandomizationHelper

    ''' <summary>
    ''' One shared generator serves every call, because new Random instances created close together
    ''' in time can share a seed and give the same values.
    ''' </summary>
    Private Shared ReadOnly _rand As New Random()

    ''' <summary>
    ''' Random is not thread-safe and concurrent requests draw images at the same time, so every
    ''' draw from the shared generator holds its lock.
    ''' </summary>
    Private Shared Function NextRandom(ByVal minValue As Integer, ByVal maxValue As Integer) As Integer
        SyncLock _rand
            Return _rand.Next(minValue, maxValue)
        End SyncLock
    End Function

    ''' <summary>
    ''' Only shared members are used, so the constructor is private and no instance can be created.
    ''' </summary>
    Private Sub New()
    End Sub

#Region "DEFAULT VALUES"

    ''' <summary>
    ''' Random CAPTCHA code type is selected from a set of all possible values 
    ''' if no values are available, default <see cref="CodeTypeEnum.AlphaNumeric"/> value is returned
    ''' </summary>
    Public Const DefaultCodeType As CodeTypeEnum = CodeTypeEnum.AlphaNumeric

    ''' <summary>
    ''' Random CAPTCHA code length is selected from the set of integers sized between 
    ''' <see cref="MinCodeLength"/> and <see cref="MaxCodeLength"/>,
    ''' default value of 5 is returned if DefaultCodeLength needs to be used
    ''' </summary>
    Public Const DefaultCodeLength As Integer = 5

    ''' <summary>
    ''' Random CAPTCHA image size is selected from the set of all Size values sized between 
    ''' <see cref="MinImageSize"/> and <see cref="MaxImageSize"/>,
    ''' default value of 250x50 is returned if DefaultImageSize needs to be used
    ''' </summary>
    Public Shared ReadOnly DefaultImageSize As New Size(250, 50)

    ''' <summary>
    ''' Random CAPTCHA image format is selected from a set of all possible values 
    ''' if no values are available, default <see cref="ImageFormatEnum.Jpeg"/> value is returned
    ''' </summary>
    Public Shared ReadOnly DefaultImageFormat As ImageFormatEnum = ImageFormatEnum.Jpeg

    ''' <summary>
    ''' Random CAPTCHA font style is selected from a set of all possible values 
    ''' if no values are available, default <see cref="TextStyleEnum.Bronx"/> value is returned
    ''' </summary>
    Public Const DefaultTextStyle As TextStyleEnum = _
    												TextStyleEnum.Bronx

#End Region

#Region "MIN/MAX VALUES"

    ''' <summary> Minimal length of the random CAPTCHA code </summary>
    Public Const MinCodeLength As Integer = 1

    ''' <summary> Maximal length of the random CAPTCHA code </summary>
    Public Const MaxCodeLength As Integer = 15

    ''' <summary> Minimal size of the random CAPTCHA image </summary>
    Public Shared ReadOnly MinImageSize As New Size(50, 40)

    ''' <summary> Maximal size of the random CAPTCHA image </summary>
    Public Shared ReadOnly MaxImageSize As New Size(500, 200)

#End Region

#Region "RANDOMIZATION METHODS"

    ''' <summary>
    ''' Gets a random  <see cref="CodeTypeEnum">CAPTCHA code type</see> for generating a CAPTCHA
    ''' </summary>
    ''' <param name="usedValues">Array of <see cref="CodeTypeEnum">CAPTCHA code types</see> to choose from</param>
    ''' <returns>Random <see cref="CodeTypeEnum">CAPTCHA code type</see> result</returns>
    Public Shared Function GetRandomCodeType(ByVal ParamArray usedValues As CodeTypeEnum()) _
                           As CodeTypeEnum

        Dim selectedValue = DefaultCodeType

        ' Calling with no arguments gives an empty array, so the choice is made from all enum
        ' values. Passing Nothing explicitly makes Length throw.
        If 0 = usedValues.Length Then
            Dim values = [Enum].GetValues(GetType(CodeTypeEnum))
            Dim valueIndex As Integer = NextRandom(0, values.Length)
            selectedValue = CType(valueIndex, CodeTypeEnum)
        Else
            ' A single value is returned as given, without drawing a random number.
            If 1 = usedValues.Length Then
                selectedValue = usedValues(0)
            Else
                ' NextRandom(0, n) returns 0 to n-1, so every entry can be picked. A value listed
                ' twice is picked twice as often.
                Dim valueIndex As Integer = NextRandom(0, usedValues.Length)
                selectedValue = usedValues(valueIndex)
            End If
        End If
        Return selectedValue

    End Function

    ''' <summary>
    ''' Gets a random  <see cref="CAPTCHA code length">CAPTCHA code length</see>
    ''' </summary>
    ''' <param name="min">Minimum length of the code</param>
    ''' <param name="max">Maximum length of the code</param>
    ''' <returns>Random <see cref="CAPTCHA code length">CAPTCHA code length</see> result</returns>
    Public Shared Function GetRandomCodeLength(Optional ByVal min As Integer = 0, _
                                               Optional ByVal max As Integer = 0) As Integer

        ' A max outside 1 to 15, including the default 0, falls back to 15.
        If max > MaxCodeLength OrElse max < MinCodeLength Then
            max = MaxCodeLength
        End If

        ' A min below 1 or above the clamped max falls back to 1. For example, (8, 3) keeps max 3,
        ' resets min to 1 and yields 1 to 3.
        If min < MinCodeLength OrElse min > max Then
            min = MinCodeLength
        End If

        ' The upper bound of NextRandom is exclusive, hence max + 1. For example, (4, 6) yields 4,
        ' 5 or 6.
        Return NextRandom(min, max + 1)

    End Function

    ''' <summary>
    ''' Gets a random CAPTCHA image format
    ''' </summary>
    ''' <param name="usedValues">Values to choose from</param>
    ''' <returns>CAPTCHA image format result</returns>
    Public Shared Function GetRandomImageFormat(ByVal ParamArray usedValues As ImageFormatEnum()) _
                           As ImageFormatEnum

        Dim selectedValue = DefaultImageFormat

        If 0 = usedValues.Length Then
            Dim values = [Enum].GetValues(GetType(ImageFormatEnum))
            Dim valueIndex As Integer = NextRandom(0, values.Length)
            selectedValue = CType(valueIndex, ImageFormatEnum)
        Else
            If 1 = usedValues.Length Then
                selectedValue = usedValues(0)
            Else
                Dim valueIndex As Integer = NextRandom(0, usedValues.Length)
                selectedValue = usedValues(valueIndex)
            End If
        End If
        Return selectedValue

    End Function

    ''' <summary>
    ''' Gets a CAPTCHA image size
    ''' </summary>
    ''' <returns>CAPTCHA image size result</returns>
    Public Shared Function GetRandomImageSize() As Size
        ' Zero sizes fall outside the limits, so the full range of 50 to 500 by 40 to 200 is used.
        Return GetRandomImageSize(New Size(0, 0), New Size(0, 0))
    End Function

    ''' <summary>
    ''' Gets a CAPTCHA image size
    ''' </summary>
    ''' <param name="maxSize">Maximum image size</param>
    ''' <returns>CAPTCHA image size result</returns>
    Public Shared Function GetRandomImageSize(ByVal maxSize As Size) As Size
        Return GetRandomImageSize(New Size(0, 0), maxSize)
    End Function

    ''' <summary>
    ''' Gets a CAPTCHA image size
    ''' </summary>
    ''' <param name="minSize">Minimum image size</param>
    ''' <param name="maxSize">Maximum image size</param>
    ''' <returns>CAPTCHA image size result</returns>
    Public Shared Function GetRandomImageSize(ByVal minSize As Size, ByVal maxSize As Size) As Size
        ' Size is a structure passed ByVal, so clamping changes only local copies. Width and
        ' height are clamped independently, against the same rules as code length.
        If maxSize.Width > MaxImageSize.Width OrElse _
            maxSize.Width < MinImageSize.Width Then
            maxSize.Width = MaxImageSize.Width
        End If

        ' For example, min (600, 10) with max (300, 100) gives a width of 50 to 300 and a height
        ' of 40 to 100.
        If minSize.Width < MinImageSize.Width OrElse _
            minSize.Width > maxSize.Width Then
            minSize.Width = MinImageSize.Width
        End If

        ' Both bounds are inclusive, so the width can equal maxSize.Width.
        Dim width As Integer = NextRandom(minSize.Width, maxSize.Width + 1)

        If maxSize.Height > MaxImageSize.Height OrElse _
            maxSize.Height < MinImageSize.Height Then
            maxSize.Height = MaxImageSize.Height
        End If

        If minSize.Height < MinImageSize.Height OrElse _
            minSize.Height > maxSize.Height Then
            minSize.Height = MinImageSize.Height
        End If

        Dim height As Integer = NextRandom(minSize.Height, maxSize.Height + 1)

        Return New Size(width, height)
    End Function

    ''' <summary>
    ''' Gets a random CAPTCHA text style
    ''' </summary>
    ''' <param name="usedValues">Values to choose from</param>
    ''' <returns>CAPTCHA text style result</returns>
	Public Shared Function GetRandomTextStyle(ByVal ParamArray usedValues As TextStyleEnum()) _
                           As TextStyleEnum

        Dim selectedValue = DefaultTextStyle

        If 0 = usedValues.Length Then
            Dim values = [Enum].GetValues(GetType(TextStyleEnum))
            Dim valueIndex As Integer = NextRandom(0, values.Length)
            selectedValue = CType(valueIndex, TextStyleEnum)
        Else
            If 1 = usedValues.Length Then
                selectedValue = usedValues(0)
            Else
                Dim valueIndex As Integer = NextRandom(0, usedValues.Length)
                selectedValue = usedValues(valueIndex)
            End If
        End If
        Return selectedValue

    End Function

#End Region

End Class
