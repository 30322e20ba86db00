Imports System.Drawing
Imports VBNetBotDetectRandomDemo

Public Class RandomizationHelperTests

    <Fact>
    Public Sub CodeLengthOutOfOrderFallsBackToOneUpToMax()
        Dim seen As New HashSet(Of Integer)
        For i As Integer = 1 To 300
            seen.Add(RandomizationHelper.GetRandomCodeLength(8, 3))
        Next
        Assert.Equal(New Integer() {1, 2, 3}, seen.OrderBy(Function(length) length).ToArray())
    End Sub

    <Fact>
    Public Sub ImageSizeIsClampedToItsLimits()
        For i As Integer = 1 To 300
            Dim size As Size = RandomizationHelper.GetRandomImageSize(New Size(600, 10), New Size(300, 100))
            Assert.InRange(size.Width, 50, 300)
            Assert.InRange(size.Height, 40, 100)
        Next
    End Sub

    <Fact>
    Public Sub ConcurrentCallsKeepTheGeneratorRandom()
        Dim threads As New List(Of Threading.Thread)
        For t As Integer = 1 To 8
            threads.Add(New Threading.Thread(Sub()
                                                 For i As Integer = 1 To 10000000
                                                     RandomizationHelper.GetRandomCodeLength(1, 15)
                                                 Next
                                             End Sub))
            threads.Last().Start()
        Next
        threads.ForEach(Sub(thread) thread.Join())
        Dim seen As New HashSet(Of Integer)
        For i As Integer = 1 To 100
            seen.Add(RandomizationHelper.GetRandomCodeLength(1, 15))
        Next
        Assert.True(seen.Count > 1)
    End Sub

    <Fact>
    Public Sub SingleValueIsReturnedAsGiven()
        Assert.Equal(CodeTypeEnum.Alpha, RandomizationHelper.GetRandomCodeType(CodeTypeEnum.Alpha))
        Assert.Equal(TextStyleEnum.Grid, RandomizationHelper.GetRandomTextStyle(TextStyleEnum.Grid))
    End Sub

End Class
