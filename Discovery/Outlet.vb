''' <summary>
''' Holds one outlet's settings and current state as a record whose properties are all publicly
''' settable, filled either one by one after the empty constructor or at once through the
''' six-argument constructor.
''' </summary>
Public Class Outlet
    ''' <summary>
    ''' Index number
    ''' </summary>
    Public Property OutletIndex As Integer
    Public Property OutletNumber As Integer
    Public Property OutletName() As String
    Public Property Controlled() As Boolean
    Public Property Delay() As Integer
    Public Property SeqOrder() As Integer
    Public Property CurrentState() As String

    Public Sub New()

    End Sub

    ''' <summary>
    ''' SeqOrder is not set here and stays 0; note that the outlet number comes last, after state.
    ''' </summary>
    Public Sub New(ByVal outletIndex As Integer, ByVal name As String, ByVal controlled As Boolean, ByVal delay As Integer, ByVal state As String, ByVal outletNumber As Integer)
        Me.OutletIndex = outletIndex
        Me.OutletName = name
        Me.Controlled = controlled
        Me.Delay = delay
        Me.CurrentState = state
        Me.OutletNumber = outletNumber
    End Sub

End Class
