' Stands in for NN_Lib_NET6.NeuralNet, the self-organising map of the maker's neural-network
' library, which cannot be had. Only the members src/Clusterizer.vb calls are here.
Namespace NN_Lib_NET6

    ''' <summary>
    ''' Self-organising map with one layer of neurons, one weight per input each. The neuron closest
    ''' to the input wins; it and the neurons within the learn radius of its index learn.
    ''' </summary>
    Public Class NeuralNet
        Private m_Weights(,) As Double '// (neuron, input)
        Private m_Inputs() As Double
        Private m_ActivationFunction As Integer
        Private m_LearnRate As Double
        Private m_LearnRadius As Integer
        Private m_Winner As Integer

        ''' <summary>
        ''' Creates hiddenLayers(0) neurons with one weight per input, each at random within
        ''' ±initialWeights. networkType and layers are taken as given; the activation function
        ''' (Clusterizer.enuActivationFunction as Integer) is kept.
        ''' </summary>
        Public Sub New(ByVal networkType As String, ByVal layers As Integer, ByVal inputs As Integer,
                       ByVal hiddenLayers() As Integer, ByVal initialWeights As Double, ByVal activationFunction As Integer)
            Dim rnd As New Random()
            ReDim m_Weights(hiddenLayers(0) - 1, inputs - 1)
            ReDim m_Inputs(inputs - 1)
            For idxNeuron As Integer = 0 To hiddenLayers(0) - 1
                For idxInput As Integer = 0 To inputs - 1
                    m_Weights(idxNeuron, idxInput) = (2 * rnd.NextDouble() - 1) * initialWeights
                Next
            Next
            m_ActivationFunction = activationFunction
        End Sub

        ''' <summary>Number of inputs (weights per neuron).</summary>
        Public Function GetNumberOfInputs() As Integer
            Return m_Weights.GetLength(1)
        End Function

        ''' <summary>Number of neurons (clusters).</summary>
        Public Function GetNumberOfOutputs() As Integer
            Return m_Weights.GetLength(0)
        End Function

        ''' <summary>Sets every weight to 1/√inputs, the convex-combination start.</summary>
        Public Sub InitSynapsesConvex()
            For idxNeuron As Integer = 0 To GetNumberOfOutputs() - 1
                For idxInput As Integer = 0 To GetNumberOfInputs() - 1
                    m_Weights(idxNeuron, idxInput) = 1 / Math.Sqrt(GetNumberOfInputs())
                Next
            Next
        End Sub

        ''' <summary>Sets the weight from input to output neuron; the map has only layer 0.</summary>
        Public Sub SetSynapse(ByVal value As Double, ByVal layer As Integer, ByVal output As Integer, ByVal input As Integer)
            m_Weights(output, input) = value
        End Sub

        ''' <summary>Scales each neuron's weight vector to unit length.</summary>
        Public Sub NormalizeSynapses()
            For idxNeuron As Integer = 0 To GetNumberOfOutputs() - 1
                Dim length As Double = 0
                For idxInput As Integer = 0 To GetNumberOfInputs() - 1
                    length += m_Weights(idxNeuron, idxInput) ^ 2
                Next
                For idxInput As Integer = 0 To GetNumberOfInputs() - 1
                    m_Weights(idxNeuron, idxInput) /= Math.Sqrt(length)
                Next
            Next
        End Sub

        ''' <summary>Sets the rate LearnSOFM moves the weights by.</summary>
        Public Sub SetLearnRate(ByVal rate As Double)
            m_LearnRate = rate
        End Sub

        ''' <summary>Sets how many neuron indices on each side of the winner learn.</summary>
        Public Sub SetLearnRadius(ByVal radius As Integer)
            m_LearnRadius = radius
        End Sub

        ''' <summary>Sets the input vector as given.</summary>
        Public Sub SetInputValues(ByVal values() As Double)
            m_Inputs = CType(values.Clone(), Double())
        End Sub

        ''' <summary>
        ''' Sets each input to a·x + (1 − a)/√inputs with a = progress capped at 1 (convex
        ''' combination). With normalize True the vector is first scaled to unit length.
        ''' </summary>
        Public Sub SetInputValuesConvex(ByVal values() As Double, ByVal progress As Double, ByVal normalize As Boolean)
            Dim a As Double = Math.Min(progress, 1.0)
            Dim length As Double = 1
            If normalize Then
                length = 0
                For Each value As Double In values
                    length += value ^ 2
                Next
            End If
            ReDim m_Inputs(values.Length - 1)
            For idxInput As Integer = 0 To values.Length - 1
                m_Inputs(idxInput) = a * values(idxInput) / Math.Sqrt(length) + (1 - a) / Math.Sqrt(values.Length)
            Next
        End Sub

        ''' <summary>
        ''' Finds the neuron with the least Euclidean distance to the input; on a tie the lowest
        ''' index wins.
        ''' </summary>
        Public Sub PropagateSOFM()
            Dim bestDistance As Double = Double.MaxValue
            For idxNeuron As Integer = 0 To GetNumberOfOutputs() - 1
                Dim distance As Double = 0
                For idxInput As Integer = 0 To GetNumberOfInputs() - 1
                    distance += (m_Inputs(idxInput) - m_Weights(idxNeuron, idxInput)) ^ 2
                Next
                distance = Math.Sqrt(distance)
                If distance < bestDistance Then
                    bestDistance = distance
                    m_Winner = idxNeuron
                End If
            Next
        End Sub

        ''' <summary>
        ''' Moves every neuron whose index lies within the learn radius of the winner's toward the
        ''' input: w += rate·(x − w).
        ''' </summary>
        Public Sub LearnSOFM()
            For idxNeuron As Integer = 0 To GetNumberOfOutputs() - 1
                If Math.Abs(idxNeuron - m_Winner) <= m_LearnRadius Then
                    For idxInput As Integer = 0 To GetNumberOfInputs() - 1
                        m_Weights(idxNeuron, idxInput) += m_LearnRate * (m_Inputs(idxInput) - m_Weights(idxNeuron, idxInput))
                    Next
                End If
            Next
        End Sub

        ''' <summary>The winner's 0-based index from the last PropagateSOFM.</summary>
        Public Function GetClosestNeuron() As Integer
            Return m_Winner
        End Function
    End Class

End Namespace
