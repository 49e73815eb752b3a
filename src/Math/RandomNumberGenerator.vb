' Produces a random ordering of an array's positions. GetRandomizedNumbers stages the indices 0 to
' n-1 as RandomNumber items in the RandomNumbers list, then draws them out one by one at random
' without replacement. The list is cleared on every call, so it only holds state during a single
' call.
Imports ZallaLor.MathResourceStudio.MyCollections

Namespace Math
    Public Class RandomNumberGenerator
        Private _randomNumbers As TCollection(Of RandomNumber)
        Public Sub New()
            Me._randomNumbers = New TCollection(Of RandomNumber)()
        End Sub

        Public ReadOnly Property RandomNumbers() As TCollection(Of RandomNumber)
            Get
                Return Me._randomNumbers
            End Get
        End Property
        ''' <summary>
        ''' The caller's array is overwritten and returned. Only its length is read, so the result
        ''' is always a permutation of 0 to n-1 whatever values were passed in.
        ''' </summary>
        Public Function GetRandomizedNumbers(ByVal numbers() As Integer) As Integer()
            If (numbers Is Nothing) Then
                Throw New ArgumentNullException("numbers")
            End If
            Dim i As Integer = 0
            Dim vCount As Integer = 0
            Dim rNum As Integer = 0
            Dim n As RandomNumber

            RandomNumbers.Clear()
            vCount = numbers.Length
            For i = 0 To vCount - 1
                n = New RandomNumber
                n.Number1 = i
                RandomNumbers.Add(n)
            Next

            Randomize()
            ' The For bound is fixed when the loop starts, so lowering vCount only narrows the
            ' draw to the items still left. Example: with list [0,1,2], Rnd 0.5 gives Int(1.5) =
            ' 1, so numbers(0) = 1 and the list becomes [0,2].
            For i = 0 To vCount - 1
                rNum = Int(vCount * Rnd())
                numbers(i) = RandomNumbers(rNum).Number1
                Me.RandomNumbers.RemoveAt(rNum)
                vCount -= 1
            Next
            Return numbers
        End Function
    End Class

    Public Class RandomNumber
        Public Property Number1() As Long
        Public Property Number2() As Long
    End Class
End Namespace
