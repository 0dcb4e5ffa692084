''' <summary>
''' Returns a random number
''' </summary>
''' <remarks>
''' ShortDescription:Contains methods for generating random numbers
''' LastEdit:03/04/2011
''' </remarks>
Public Class URandom
    Private Shared ReadOnly sharedRand As New Random
    ''' <summary>
    ''' Returns a random number between lower and upper bounds
    ''' </summary>
    ''' <param name="Inicio">The lower bound</param>
    ''' <param name="Fim">The upper bound. If it is not greater than Inicio, the lower bound is zero</param>
    ''' <returns>int</returns>
    ''' <examples>
    ''' <example title="Sample 1 - A random int between 30 and 50">
    ''' int n = URandom.getRandomIntBetween(30,50);
    ''' //n contains a random integer between 30 and 50
    ''' </example>
    ''' </examples>
    Shared Function getRandomIntBetween(ByVal Inicio As Int32, ByVal Fim As Int32) As Int32
        Dim rand As Random = sharedRand

        SyncLock rand
            If Inicio < Fim Then
                Return rand.Next(Inicio, Fim)
            Else
                Return rand.Next(Fim)
            End If
        End SyncLock
    End Function
End Class
