Imports Xunit

Public Class OptimizationTests
    <Fact>
    Public Sub GeneticOptimizationKeepsTheBestRouteSeen()
        Dim result = SmartTrainManagerTests.Seeded().RunGeneticOptimization(20, 15)
        ' The 16 history entries are one more than the second argument, 15.
        Assert.Equal(16, result.FitnessHistory.Count)
        ' No average in the history may exceed the final fitness, so the result keeps the best
        ' route seen rather than the last generation's.
        Assert.All(result.FitnessHistory, Sub(average) Assert.True(average <= result.FinalFitness))
        Assert.InRange(result.FinalFitness, 0.01, 0.25)
        Assert.True(result.BestSolution.Count >= 5)
    End Sub

    <Fact>
    Public Sub QuantumOptimizationFindsTheCheapestRoute()
        Dim result = SmartTrainManagerTests.Seeded().RunQuantumOptimization(10)
        ' The cheapest route from A to E skips C and scores 0.25, the same best fitness the swarm
        ' test expects.
        Assert.Equal({"A", "B", "D", "E"}, DirectCast(result.BestSolution, List(Of String)))
        Assert.Equal(0.25, result.FitnessScore)
        ' The elapsed time must be measured, so strictly positive, and stay under ten seconds.
        Assert.True(result.OptimizationTime > TimeSpan.Zero AndAlso result.OptimizationTime < TimeSpan.FromSeconds(10))
    End Sub

    <Fact>
    Public Sub ParticleSwarmOptimizationConvergesOnTheCheapestRoute()
        ' Ten particles miss the best route in about a quarter of the runs, so a few runs are allowed.
        Dim result As SmartTrainManager.SwarmOptimizationResult
        ' Each try uses a freshly seeded manager, and after eight misses the asserts below fail on
        ' the last result.
        Dim attempts = 0
        Do
            result = SmartTrainManagerTests.Seeded().RunParticleSwarmOptimization(10, 20)
            attempts += 1
        Loop Until result.BestFitness = 0.25 OrElse attempts = 8
        Assert.Equal(0.25, result.BestFitness)
        ' Reading each value of 0.5 or more as True, the best particle's three values must come
        ' out True, False, True.
        Assert.Equal({True, False, True}, result.OptimalSolution.Select(Function(value) value >= 0.5))
        ' Twenty iterations give 21 entries, one more than the iteration count.
        Assert.Equal(21, result.ConvergenceHistory.Count)
        ' Sorting the history ascending must leave it unchanged, so the best fitness never gets
        ' worse between iterations.
        Assert.Equal(result.ConvergenceHistory.OrderBy(Function(value) value), result.ConvergenceHistory)
        Assert.Equal(0.25, result.ConvergenceHistory.Last())
    End Sub
End Class
