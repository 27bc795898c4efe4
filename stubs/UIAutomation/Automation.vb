' Stand-in for Windows UI Automation (System.Windows.Automation in UIAutomationClient), which Mono
' lacks. It holds only the types and members that the add-in calls. No WPF designer runs here, so an
' element has no children and every search finds nothing.
Namespace System.Windows.Automation

    ''' <summary>
    ''' The values match UI Automation's, with Subtree equal to Element, Children and Descendants
    ''' together. Parent and Ancestors, which the real enumeration has, are not defined here.
    ''' </summary>
    Public Enum TreeScope
        Element = 1
        Children = 2
        Descendants = 4
        Subtree = 7
    End Enum

    Public Class AutomationProperty
    End Class

    Public Class Condition
    End Class

    Public Class PropertyCondition
        Inherits Condition

        ''' <summary>
        ''' Both arguments are dropped, so the condition tests nothing, unlike UI Automation, where
        ''' it keeps the property and value to compare.
        ''' </summary>
        Public Sub New(ByVal [property] As AutomationProperty, ByVal value As Object)
        End Sub
    End Class

    Public Class AndCondition
        Inherits Condition

        Public Sub New(ByVal ParamArray conditions As Condition())
        End Sub
    End Class

    Public Class AutomationElement
        Public Shared ReadOnly IsControlElementProperty As New AutomationProperty
        Public Shared ReadOnly IsEnabledProperty As New AutomationProperty
        Public Shared ReadOnly ClassNameProperty As New AutomationProperty
        Public Shared ReadOnly NameProperty As New AutomationProperty

        ''' <summary>The element of a window; here it stands alone, with no children. A zero handle is no window.</summary>
        Public Shared Function FromHandle(ByVal hwnd As IntPtr) As AutomationElement
            If hwnd = IntPtr.Zero Then Throw New ArgumentException("The window handle is zero.", NameOf(hwnd))
            Return New AutomationElement
        End Function

        ''' <summary>
        ''' Every element reports empty name, class, id and help text and an empty rectangle, where
        ''' UI Automation reports the element's real values.
        ''' </summary>
        Public ReadOnly Property Current() As AutomationElementInformation
            Get
                Return New AutomationElementInformation
            End Get
        End Property

        ''' <summary>Nothing here can take the focus.</summary>
        Public Sub SetFocus()
            Throw New InvalidOperationException("The element cannot take the focus.")
        End Sub

        Public Function FindAll(ByVal scope As TreeScope, ByVal condition As Condition) As AutomationElementCollection
            Return New AutomationElementCollection
        End Function

        Public Function FindFirst(ByVal scope As TreeScope, ByVal condition As Condition) As AutomationElement
            Return Nothing
        End Function
    End Class

    Public Structure AutomationElementInformation
        Public ReadOnly Property Name() As String
            Get
                Return String.Empty
            End Get
        End Property

        Public ReadOnly Property ClassName() As String
            Get
                Return String.Empty
            End Get
        End Property

        Public ReadOnly Property AutomationId() As String
            Get
                Return String.Empty
            End Get
        End Property

        Public ReadOnly Property HelpText() As String
            Get
                Return String.Empty
            End Get
        End Property

        ''' <summary>An element with nothing on screen has an empty rectangle.</summary>
        Public ReadOnly Property BoundingRectangle() As System.Windows.Rect
            Get
                Return System.Windows.Rect.Empty
            End Get
        End Property
    End Structure

    Public Class AutomationElementCollection
        Implements IEnumerable

        Public ReadOnly Property Count() As Integer
            Get
                Return 0
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return New List(Of AutomationElement)().GetEnumerator()
        End Function
    End Class

    Public Class TreeWalker
        Public Sub New(ByVal condition As Condition)
        End Sub

        Public Function GetFirstChild(ByVal element As AutomationElement) As AutomationElement
            Return Nothing
        End Function

        Public Function GetNextSibling(ByVal element As AutomationElement) As AutomationElement
            Return Nothing
        End Function
    End Class

End Namespace
