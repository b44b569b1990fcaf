''' <summary>
''' Checks which questions count as valid: mixed case is accepted, Nothing and empty text are judged
''' invalid rather than throwing, and ToString gives the text trimmed of surrounding spaces.
''' </summary>
Public Class DeepThoughtQuestionTests
    <Fact>
    Public Sub ChecksTheQuestion()
        Assert.True(New MeaningOfLife.DeepThoughtQuestion("EVERYTHING in the Universe: what is LIFE's answer?").ValidQuestion)
        Assert.True(New MeaningOfLife.DeepThoughtQuestion("Meaning Of Life").ValidQuestion)
        Assert.False(New MeaningOfLife.DeepThoughtQuestion("The answer to life and everything").ValidQuestion)
        Assert.False(New MeaningOfLife.DeepThoughtQuestion(Nothing).ValidQuestion)
        Assert.False(New MeaningOfLife.DeepThoughtQuestion("").ValidQuestion)
        Assert.Equal("Meaning of life?", New MeaningOfLife.DeepThoughtQuestion("  Meaning of life?  ").ToString())
    End Sub
End Class
