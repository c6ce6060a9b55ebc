Option Strict On
Option Explicit On 




Namespace CoreFramework
''' <summary>
''' Lightweight version of a plant.  Used during Commercial Mode.
''' </summary>
''' <remarks></remarks>
<Serializable()> Public Class CustomPlant
    Inherits IMSCore.CoreFramework.Plant
    <NonSerialized()> Private m_errorHandler As New L337Toolkit.UnexpectedExceptionHandler("CustomPlant")

    ''' <summary>
    ''' Assigns a random PlantID from 40000 to 49999. Random.Next excludes its upper bound.
    ''' </summary>
    Public Sub New()
        Try
            ' Masking the ticks with Integer.MaxValue keeps the seed non-negative so CInt cannot
            ' overflow.
            Dim rn As New Random(CInt(Date.Now.Ticks And Integer.MaxValue))
            ' Make it so that this custom plant's id wont overlay with the user-saved plants.


            Me.PlantID = rn.Next(40000, 50000)

        Catch ex As Exception
            m_errorHandler.HandleException(ex, True)
        End Try
    End Sub
End Class
End Namespace
