' Wraps one designer object behind a single set of read-only members for name, caption, geometry,
' tab order, children and properties. The object can be a Windows Forms control, a
' DataGridViewColumn, a web control, an automation element or any other object. The constructor
' overload that runs decides which fields are set: mctl, mwebCtl or the grid-column flag. Every
' getter branches on those fields in the same order: component first, then mctl, then the web
' control. Values are read late, mostly by reflection on member names, and most getters swallow
' failures and fall back to 0, an empty string or Nothing. Option Compare Text makes every string
' comparison in the file case-insensitive, including type-name and column-name matching.
Option Compare Text

Imports System.Windows.Automation

''' <summary>
''' Representa un control de Windows Form
''' </summary>
''' <remarks>
''' Wraps one designer object (a Windows Forms control, a grid column, a web control or another
''' object) so that name, caption, geometry and properties can be read the same way for each.
''' </remarks>
Friend Class WinFormControl
    Implements IDisposable

    Private mapp As EnvDTE.DTE = Nothing
    Private mctl As Object = Nothing
    Private mwebCtl As System.Web.UI.Control = Nothing
    Private mcmp As System.ComponentModel.Component = Nothing
    ''' <summary>
    ''' Disposed together with this wrapper, so the WinForm passed to the constructor is disposed by
    ''' it.
    ''' </summary>
    Private mfrm As WinForm = Nothing
    ''' <summary>
    ''' Descriptors of the wrapped object, filled by each constructor. PropertiesCount and the
    ''' default Properties indexer read from it.
    ''' </summary>
    Private mpdc As System.ComponentModel.PropertyDescriptorCollection
    Private mstrPicFileNamePrefix As String = ""
    Private mfIsComponent As Boolean = False
    ''' <summary>
    ''' Set only by the DataGridViewColumn constructor. It switches HasCaption, Caption, Left,
    ''' Height, Handle, TabIndex, Parent and TabsQTy to column-specific behavior.
    ''' </summary>
    Private mfIsGridViewColumn As Boolean = False
    ''' <summary>
    ''' The value -1 means the column's x offset has not been computed yet. Left fills it on first
    ''' use and then reuses it.
    ''' </summary>
    Private _mintGridViewColLeft As Integer = -1

    Public ReadOnly Property App() As EnvDTE.DTE
        Get
            Return mapp
        End Get
    End Property

    Public ReadOnly Property Form() As WinForm
        Get
            Return mfrm
        End Get
    End Property

    ''' <summary>
    ''' Returns whichever of mctl and mwebCtl is set, preferring mctl, and Nothing when neither is.
    ''' </summary>
    Public ReadOnly Property Control() As Object
        Get
            If Not mctl Is Nothing Then
                Return mctl
            ElseIf Not mwebCtl Is Nothing Then
                Return mwebCtl
            Else
                Return Nothing
            End If
        End Get
    End Property

#Region "IDisposable Support"
    Public Overloads Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

    ''' <summary>
    ''' Only the WinForm is disposed; the other fields are just released. Any other holder of the
    ''' same WinForm sees it disposed as well.
    ''' </summary>
    Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not mctl Is Nothing Then mctl = Nothing
            If Not mcmp Is Nothing Then mcmp = Nothing
            If Not mwebCtl Is Nothing Then mwebCtl = Nothing
            If Not mfrm Is Nothing Then
                mfrm.Dispose()
                mfrm = Nothing
            End If
            If Not mpdc Is Nothing Then mpdc = Nothing
            If Not Me.mapp Is Nothing Then Me.mapp = Nothing
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Stores the automation element itself in mctl, so the reflection-based getters look up
    ''' members such as Name or Top on the AutomationElement type. Any exception is swallowed, and
    ''' if GetProperties fails, mpdc stays Nothing.
    ''' </summary>
    Public Sub New(ByVal rctl As AutomationElement, ByVal rfrm As WinForm, ByVal rapp As EnvDTE.DTE, ByVal vstrPicFileNamePrefix As String)
        Try
            mapp = rapp
            mctl = rctl
            mfrm = rfrm
            mpdc = System.ComponentModel.TypeDescriptor.GetProperties(mctl)
            mstrPicFileNamePrefix = vstrPicFileNamePrefix
        Catch ex As Exception

        End Try
    End Sub
    Public Sub New(ByVal rctl As System.Windows.Forms.Control, ByVal rfrm As WinForm, ByVal rapp As EnvDTE.DTE, ByVal vstrPicFileNamePrefix As String)
        Try
            mapp = rapp
            mctl = rctl
            mfrm = rfrm
            mpdc = System.ComponentModel.TypeDescriptor.GetProperties(mctl)
            mstrPicFileNamePrefix = vstrPicFileNamePrefix
        Catch ex As Exception

        End Try
    End Sub

    Public Sub New(ByVal rctl As System.Web.UI.Control, ByVal rfrm As WinForm, ByVal rapp As EnvDTE.DTE, ByVal vstrPicFileNamePrefix As String)
        Try
            mapp = rapp
            mwebCtl = rctl
            mfrm = rfrm
            mpdc = System.ComponentModel.TypeDescriptor.GetProperties(mwebCtl)
            mstrPicFileNamePrefix = vstrPicFileNamePrefix
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' The only overload that sets mfIsGridViewColumn. VB chooses the overload from the argument's
    ''' compile-time type, so a column passed as Object reaches the Object overload and is treated
    ''' as an ordinary control.
    ''' </summary>
    Public Sub New(ByVal rctl As System.Windows.Forms.DataGridViewColumn, ByVal rfrm As WinForm, ByVal rapp As EnvDTE.DTE, ByVal vstrPicFileNamePrefix As String)
        Try
            mfIsGridViewColumn = True
            mapp = rapp
            mctl = rctl
            mfrm = rfrm
            mpdc = System.ComponentModel.TypeDescriptor.GetProperties(mctl)
            mstrPicFileNamePrefix = vstrPicFileNamePrefix
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Fallback for any other type. It fills the same fields as the Windows Forms overload.
    ''' </summary>
    Public Sub New(ByVal rctl As Object, ByVal rfrm As WinForm, ByVal rapp As EnvDTE.DTE, ByVal vstrPicFileNamePrefix As String)
        Try
            mapp = rapp
            mctl = rctl
            mfrm = rfrm
            mpdc = System.ComponentModel.TypeDescriptor.GetProperties(mctl)
            mstrPicFileNamePrefix = vstrPicFileNamePrefix
        Catch ex As Exception

        End Try
    End Sub

    Public ReadOnly Property PropertiesCount() As Integer
        Get
            Return mpdc.Count
        End Get
    End Property

    ''' <summary>
    ''' The index goes through CStr and is tried as a number first. Properties(3) reads the fourth
    ''' descriptor by position, and Properties("Text") looks one up by name. The target object is
    ''' mcmp for a component, otherwise mctl, otherwise mwebCtl. A position out of range throws and
    ''' gives Nothing. A name with no matching descriptor gives a WinFormProperty wrapping Nothing,
    ''' whose members then throw.
    ''' </summary>
    Default Public ReadOnly Property Properties(ByVal vstrPrpIndex As Object) As WinFormProperty
        Get
            Try
                If mfIsComponent = False Then
                    If mctl IsNot Nothing Then
                        If HelpGenUtils.IsInteger(CStr(vstrPrpIndex)) Then
                            Return New WinFormProperty(mctl, mpdc(CInt(CStr(vstrPrpIndex))))
                        Else
                            Return New WinFormProperty(mctl, mpdc(CStr(vstrPrpIndex)))
                        End If
                    Else
                        If HelpGenUtils.IsInteger(CStr(vstrPrpIndex)) Then
                            Return New WinFormProperty(mwebCtl, mpdc(CInt(CStr(vstrPrpIndex))))
                        Else
                            Return New WinFormProperty(mwebCtl, mpdc(CStr(vstrPrpIndex)))
                        End If

                    End If
                Else
                    If HelpGenUtils.IsInteger(CStr(vstrPrpIndex)) Then
                        Return New WinFormProperty(mcmp, mpdc(CInt(CStr(vstrPrpIndex))))
                    Else
                        Return New WinFormProperty(mcmp, mpdc(CStr(vstrPrpIndex)))
                    End If

                End If
            Catch ex As Exception
                Return Nothing
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Walks every descriptor by position, then reads its value again by name. WinFormProperty.Name
    ''' returns the DisplayName, while the string indexer matches descriptor names. A property whose
    ''' display name differs from its name therefore fails that lookup; the Catch swallows the
    ''' failure and the loop continues.
    ''' </summary>
    Sub ListControlProperties()
        'Enumerate the properties
        Dim i As Integer
        Dim sPrpName As String
        Dim sVal As String
        For i = 0 To PropertiesCount - 1
            sPrpName = Properties(i).Name
            Try
                sVal = Properties(sPrpName).Value.ToString
            Catch ex As Exception

            End Try
        Next
    End Sub

    ''' <summary>
    ''' Reads Name by reflection and gives an empty string when the member is missing or throws. A
    ''' web control gives its ID, and a component gives the name of its site.
    ''' </summary>
    Public ReadOnly Property Name() As String
        Get
            If mfIsComponent = False Then
                If mctl IsNot Nothing Then
                    Dim sName As String = String.Empty
                    Try
                        sName = mctl.GetType.InvokeMember("Name", Reflection.BindingFlags.GetProperty, Nothing, mctl, Nothing)
                    Catch ex As Exception

                    End Try
                    Return sName
                Else
                    Return mwebCtl.ID
                End If
            Else
                Dim cmp As System.Windows.Forms.MenuItem = mcmp.Site.Component
                Return cmp.Site.Name
            End If
        End Get
    End Property

    ''' <summary>
    ''' Grid columns and components always have a caption. A Windows Forms control qualifies when
    ''' its exact full type name is in the list, so a class derived from Button falls through to the
    ''' check for a non-empty Caption member. A missing Caption member throws inside the Try and
    ''' counts as no caption. A web control, with mctl Nothing, returns False.
    ''' </summary>
    Public ReadOnly Property HasCaption() As Boolean
        Get
            If mfIsGridViewColumn = True Then
                Return True
            Else

                If mfIsComponent = False Then
                    If mctl IsNot Nothing Then
                        Dim s As String = mctl.GetType.ToString
                        Select Case s
                            Case "System.Windows.Forms.Label", "System.Windows.Forms.LinkLabel", "System.Windows.Forms.Button", "System.Windows.Forms.CheckBox", "System.Windows.Forms.RadioButton", "System.Windows.Forms.GroupBox", "System.Windows.Forms.DataGridViewColumn"
                                Return True
                            Case Else
                                Dim val As String = String.Empty
                                Try
                                    val = mctl.GetType.InvokeMember("Caption", Reflection.BindingFlags.GetProperty, Nothing, mctl, Nothing)
                                Catch ex As Exception

                                End Try
                                Return Not String.IsNullOrEmpty(val)
                        End Select
                    End If
                    Return False
                Else
                    Return True
                End If
            End If
        End Get
    End Property

    ''' <summary>
    ''' Prefers Text and falls back to Name when Text is empty, so a TextBox named txtCity with no
    ''' text gives "txtCity". Grid columns return HeaderText, and web controls return their ID.
    ''' Nothing here is caught, so a missing Text member throws to the caller.
    ''' </summary>
    Public ReadOnly Property Caption() As String
        Get
            If mfIsComponent = False Then
                If mctl IsNot Nothing Then
                    If mfIsGridViewColumn = False Then
                        Dim sName As String = mctl.GetType.InvokeMember("Text", Reflection.BindingFlags.GetProperty, Nothing, mctl, Nothing)
                        If String.IsNullOrEmpty(sName) = True Then
                            sName = mctl.GetType.InvokeMember("Name", Reflection.BindingFlags.GetProperty, Nothing, mctl, Nothing)
                        End If
                        Return sName
                    Else
                        Dim sHeaderText As String = mctl.GetType.InvokeMember("HeaderText", Reflection.BindingFlags.GetProperty, Nothing, mctl, Nothing)
                        Return sHeaderText
                    End If
                Else
                    Return mwebCtl.ID
                End If
            Else
                Dim cmp As System.Windows.Forms.MenuItem = mcmp.Site.Component
                Return cmp.Text
            End If
        End Get
    End Property

    ''' <summary>
    ''' Gives zero for grid columns, web controls and components, and whenever reflection fails.
    ''' </summary>
    Public ReadOnly Property Top() As Integer
        Get
            Dim iTop As Integer = 0
            If mfIsComponent = False AndAlso mctl IsNot Nothing Then
                If mfIsGridViewColumn = False Then
                    Try
                        iTop = mctl.GetType.InvokeMember("Top", Reflection.BindingFlags.GetProperty, Nothing, mctl, Nothing)
                    Catch ex As Exception

                    End Try
                End If
            End If
            Return iTop
        End Get
    End Property

    Public ReadOnly Property Left() As Integer
        Get
            Dim iLeft As Integer = 0
            If mfIsComponent = False AndAlso mctl IsNot Nothing Then
                If mfIsGridViewColumn = False Then
                    Try
                        iLeft = mctl.GetType.InvokeMember("Left", Reflection.BindingFlags.GetProperty, Nothing, mctl, Nothing)
                    Catch ex As Exception

                    End Try
                Else
                    ' After the first computation, later calls return the stored offset without
                    ' re-reading any column widths.
                    If _mintGridViewColLeft > -1 Then
                        iLeft = _mintGridViewColLeft
                    Else
                        'Necesito saber cual es la posicion del grid dentro del form
                        Dim dgv As System.Windows.Forms.DataGridView = Nothing
                        Try
                            dgv = mctl.GetType.InvokeMember("DataGridView", Reflection.BindingFlags.GetProperty, Nothing, mctl, Nothing)
                        Catch ex As Exception
                        End Try
                        ' The offset is RowHeadersWidth plus the widths of every column before
                        ' this one, in collection order. With row headers 41 wide and columns 100
                        ' and 80 wide ahead of it, Left is 221. When no name matches, the sum
                        ' covers all columns. When the DataGridView cannot be read, Left is 0 and
                        ' nothing is cached.
                        If dgv IsNot Nothing Then
                            _mintGridViewColLeft = dgv.RowHeadersWidth
                            For Each col As System.Windows.Forms.DataGridViewColumn In dgv.Columns
                                ' Under Option Compare Text, names that differ only by case count
                                ' as equal, so the loop stops at the first such column.
                                If col.Name = Name Then
                                    Exit For
                                Else
                                    _mintGridViewColLeft += col.Width
                                End If
                            Next
                            iLeft = _mintGridViewColLeft
                        End If
                    End If
                End If
            End If
            Return iLeft
        End Get
    End Property

    Public ReadOnly Property Width() As Integer
        Get
            Dim iWidth As Integer = 0
            ' Grid columns take this path too and read the column's own Width.
            If mfIsComponent = False AndAlso mctl IsNot Nothing Then
                Try
                    iWidth = mctl.GetType.InvokeMember("Width", Reflection.BindingFlags.GetProperty, Nothing, mctl, Nothing)
                Catch ex As Exception

                End Try
            End If
            Return iWidth
        End Get
    End Property

    Public ReadOnly Property Height() As Integer
        Get
            Dim iHeight As Integer = 0
            If mfIsComponent = False AndAlso mctl IsNot Nothing Then
                If mfIsGridViewColumn = False Then
                    Try
                        iHeight = mctl.GetType.InvokeMember("Height", Reflection.BindingFlags.GetProperty, Nothing, mctl, Nothing)
                    Catch ex As Exception

                    End Try
                Else
                    ' A grid column's height is its grid's ColumnHeadersHeight, so every column of
                    ' one grid reports the same height.
                    Try
                        Dim dgv As System.Windows.Forms.DataGridView = mctl.GetType.InvokeMember("DataGridView", Reflection.BindingFlags.GetProperty, Nothing, mctl, Nothing)
                        iHeight = dgv.ColumnHeadersHeight
                    Catch ex As Exception

                    End Try
                End If
            End If
            Return iHeight
        End Get
    End Property

    ''' <summary>
    ''' Reading Handle on a Windows Forms control creates its window handle if it does not exist
    ''' yet. Grid columns, web controls and components give IntPtr.Zero.
    ''' </summary>
    Public ReadOnly Property Handle() As IntPtr
        Get
            Dim iHndl As System.IntPtr = System.IntPtr.Zero
            If mfIsComponent = False AndAlso mctl IsNot Nothing AndAlso mfIsGridViewColumn = False Then
                Try
                    Dim wfHndl As Object = mctl.GetType.InvokeMember("Handle", Reflection.BindingFlags.GetProperty, Nothing, mctl, Nothing)
                    iHndl = If(wfHndl Is Nothing, Nothing, CType(wfHndl, IntPtr))
                Catch ex As Exception

                End Try
            End If
            Return iHndl
        End Get
    End Property

    ''' <summary>
    ''' Grid columns report their Index within the grid in place of a tab index.
    ''' </summary>
    Public ReadOnly Property TabIndex() As Integer
        Get
            Dim iTabIndex As Integer = 0
            If mfIsComponent = False AndAlso mctl IsNot Nothing Then
                Try
                    If mfIsGridViewColumn = False Then
                        iTabIndex = mctl.GetType.InvokeMember("TabIndex", Reflection.BindingFlags.GetProperty, Nothing, mctl, Nothing)
                    Else
                        iTabIndex = mctl.GetType.InvokeMember("Index", Reflection.BindingFlags.GetProperty, Nothing, mctl, Nothing)
                    End If

                Catch ex As Exception

                End Try
            End If
            Return iTabIndex
        End Get
    End Property

    ''' <summary>
    ''' Declared with Shadows, not Overrides, so only a call made through a WinFormControl-typed
    ''' reference gets the wrapped object's type. Through an Object reference, GetType still returns
    ''' WinFormControl.
    ''' </summary>
    Public Shadows Function [GetType]() As System.Type
        If mfIsComponent = False Then
            If mctl IsNot Nothing Then
                Return mctl.GetType
            Else
                Return mwebCtl.GetType
            End If
        Else
            Return mcmp.GetType
        End If
    End Function

    ''' <summary>
    ''' For a DataGridView, returns a VB Collection of its columns keyed by column name. Keys must
    ''' be unique, so two columns with the same name make Add throw. Any other mctl must be a
    ''' Windows Forms control, or the CType throws. Components return Nothing.
    ''' </summary>
    Public ReadOnly Property Controls() As Object
        Get
            If mfIsComponent = False Then
                If mctl IsNot Nothing Then
                    Dim s As String = HelpGenUtils.ClassName(mctl)
                    Select Case s
                        Case "DataGridView"
                            Dim dgv As System.Windows.Forms.DataGridView = mctl
                            Dim col As New Collection
                            For Each gvc As System.Windows.Forms.DataGridViewColumn In dgv.Columns
                                col.Add(gvc, gvc.Name)
                            Next
                            Return col
                        Case Else
                            Return CType(mctl, System.Windows.Forms.Control).Controls
                    End Select
                Else
                    Return mwebCtl.Controls
                End If
            End If
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' A grid column's parent is its DataGridView, and a web control's parent is its web parent.
    ''' Any other mctl must be a Windows Forms control for the cast to succeed.
    ''' </summary>
    Public ReadOnly Property Parent() As Object
        Get
            If Not mctl Is Nothing Then
                If mfIsGridViewColumn = False Then
                    Return CType(mctl, System.Windows.Forms.Control).Parent
                Else
                    Return CType(mctl, System.Windows.Forms.DataGridViewColumn).DataGridView
                End If
            Else
                Return mwebCtl.Parent
            End If
        End Get
    End Property

    ''' <summary>
    ''' Assigning mctl to a TabControl variable throws for any other type, and the Catch turns that
    ''' into 0. Only a TabControl can therefore report a nonzero count.
    ''' </summary>
    Public ReadOnly Property TabsQTy() As Integer
        Get
            Try
                If Not mctl Is Nothing Then
                    If mfIsGridViewColumn = False Then
                        Dim tbc As System.Windows.Forms.TabControl = mctl
                        Return tbc.TabPages.Count
                    Else
                        Return 0
                    End If
                Else
                    Return 0
                End If
            Catch ex As Exception
                Return 0
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Equal to the tab count, which lays all tabs out in one row.
    ''' </summary>
    Public ReadOnly Property TabsPerRow() As Integer
        Get
            Return TabsQTy
        End Get
    End Property

    ''' <summary>
    ''' Fixed tab sizes, the same for every control.
    ''' </summary>
    Public ReadOnly Property TabFixedHeight() As Integer
        Get
            Return 20
        End Get
    End Property

    Public ReadOnly Property TabFixedWidth() As Integer
        Get
            Return 80
        End Get
    End Property

    ''' <summary>
    ''' Always False for this wrapper.
    ''' </summary>
    Public ReadOnly Property IsForm() As Boolean
        Get
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Reads always give 0, and assigned values are dropped.
    ''' </summary>
    Public Property HelpContextId() As Integer
        Get
            Return 0
        End Get
        Set(ByVal value As Integer)
        End Set
    End Property

    ''' <summary>
    ''' True whenever mctl is Nothing, which covers the web-control overload and also any wrapper
    ''' built around Nothing.
    ''' </summary>
    Public ReadOnly Property IsWebControl() As Boolean
        Get
            Return mctl Is Nothing
        End Get
    End Property

End Class
