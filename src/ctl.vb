' Holds parsed form or window descriptions as trees: CControl nodes carry a type name, a
' string-keyed property bag and child controls, and CMenuItem nodes form menu trees. CControl
' getters fill unset fields lazily from the bag and from each other, and keep what they find. Name
' comes from a "Name" entry or from Caption, and Caption comes from "Content", then "Header",
' then, for some types, the text. Option Compare Text makes the type-name Select Case ignore
' letter case, while dictionary keys still match case exactly.
Option Compare Text
Option Explicit On
Option Strict On

Friend Class CControl
    Private mCol As New Collection
    ''' <summary>
    ''' Parent starts as a placeholder object rather than Nothing.
    ''' </summary>
    Private mParent As Object = New Object
    Private mstrTypeName As String
    Private mstrName As String
    Private mstrCaption As String
    Private mstrText As String
    Private mintLeft As Integer
    Private mintTop As Integer
    Private mintWidth As Integer
    Private mintHeight As Integer
    Private mintTabIndex As Integer

    ''' <summary>
    ''' Raw name/value pairs for the control. Properties exposes this same dictionary, so callers
    ''' can add entries directly as well as through PropertyAdd.
    ''' </summary>
    Private mcolProperties As New System.Collections.Generic.Dictionary(Of String, String)
    '----------------------------------------------------------------------------
    '  General 
    '----------------------------------------------------------------------------
    Public ReadOnly Property Properties() As System.Collections.Generic.Dictionary(Of String, String)
        Get
            Return mcolProperties
        End Get
    End Property

    Public Property TypeName() As String
        Get
            Return mstrTypeName
        End Get
        Set(ByVal Value As String)
            mstrTypeName = Value
        End Set
    End Property

    Public Property Name() As String
        Get
            ' If the name was never set, it is read from a "Name" key in Properties, if there is
            ' one. A name found here or taken from Caption is stored for later reads.
            If String.IsNullOrEmpty(mstrName) = True Then
                mcolProperties.TryGetValue("Name", mstrName)
            End If
            If String.IsNullOrEmpty(mstrName) = True Then
                mstrName = Caption
            End If
            Return mstrName
        End Get
        Set(ByVal Value As String)
            mstrName = Value
        End Set
    End Property

    Public Property Caption() As String
        Get
            'Build from hidden properties
            On Error Resume Next
            ' On Error Resume Next means a missing key, which makes Dictionary.Item throw, leaves
            ' mstrCaption unchanged and moves on to the next fallback.
            If String.IsNullOrEmpty(mstrCaption) = True Then
                mstrCaption = mcolProperties.Item("Content")
            End If


            If String.IsNullOrEmpty(mstrCaption) = True Then
                mstrCaption = mcolProperties.Item("Header")
            End If

            If String.IsNullOrEmpty(mstrCaption) = True Then
                ' Reads the mstrText field rather than the Text property, which itself falls back
                ' to Caption, so the two getters never call each other endlessly. Type names match
                ' in any letter case, so "button" also qualifies.
                Select Case mstrTypeName
                    Case "Button", "CheckBox", "RadioButton", "Label"
                        mstrCaption = mstrText
                End Select
            End If
            Return mstrCaption
        End Get
        Set(ByVal Value As String)
            mstrCaption = Value
        End Set
    End Property

    Public Property Text() As String
        Get
            If String.IsNullOrEmpty(mstrText) = True Then
                ' Stores the caption as the text, so after this later caption changes no longer
                ' show through Text.
                mstrText = Caption
            End If
            Return mstrText
        End Get
        Set(ByVal Value As String)
            mstrText = Value
        End Set
    End Property

    Public Property Controls() As Collection
        Get
            Return mCol
        End Get
        Set(ByVal Value As Collection)
            mCol = Value
        End Set
    End Property

    Public Property Parent() As Object
        Get
            Return mParent
        End Get
        Set(ByVal Value As Object)
            mParent = Value
        End Set
    End Property

    Public Sub AddControl(ByRef rctl As CControl)
        ' Children go into a VB Collection, which keeps insertion order and is indexed from 1.
        mCol.Add(rctl)
    End Sub

    Public Property TabIndex() As Integer
        Get
            Return mintTabIndex
        End Get
        Set(ByVal Value As Integer)
            mintTabIndex = Value
        End Set
    End Property

    Public Property Left() As Integer
        Get
            'Build from hidden properties
            If mintLeft = 0 Then
                ' Zero means unset: the getter tries the "Left" entry, so "120" gives 120. A
                ' missing or non-numeric entry leaves 0, so a real 0 repeats the lookup on every
                ' read.
                Try : mintLeft = CInt(mcolProperties.Item("Left")) : Catch ex As Exception : End Try
            End If
            Return mintLeft
        End Get
        Set(ByVal Value As Integer)
            mintLeft = Value
        End Set
    End Property

    Public Property Top() As Integer
        Get
            'Build from hidden properties
            If mintTop = 0 Then
                ' Uses the same zero-means-unset lookup as Left, here on the "Top" entry.
                Try : mintTop = CInt(mcolProperties.Item("Top")) : Catch ex As Exception : End Try
            End If
            Return mintTop
        End Get
        Set(ByVal Value As Integer)
            mintTop = Value
        End Set
    End Property

    Public Property Width() As Integer
        Get
            'Build from hidden properties
            If mintWidth = 0 Then
                ' Uses the same zero-means-unset lookup as Left, here on the "Width" entry.
                Try : mintWidth = CInt(mcolProperties.Item("Width")) : Catch ex As Exception : End Try
            End If
            Return mintWidth
        End Get
        Set(ByVal Value As Integer)
            mintWidth = Value
        End Set
    End Property

    Public Property Height() As Integer
        Get
            'Build from hidden properties
            If mintHeight = 0 Then
                ' Uses the same zero-means-unset lookup as Left, here on the "Height" entry.
                Try : mintHeight = CInt(mcolProperties.Item("Height")) : Catch ex As Exception : End Try
            End If
            Return mintHeight
        End Get
        Set(ByVal Value As Integer)
            mintHeight = Value
        End Set
    End Property

    Public Sub PropertyAdd(ByVal vstrName As String, ByVal vstrValue As String)
        ' Dictionary.Add throws on a key already present, so each property name can be added only
        ' once, and keys are case-sensitive.
        mcolProperties.Add(vstrName, vstrValue)
    End Sub

End Class

Public Class CMenuItem
    Private mCol As New Collection
    ''' <summary>
    ''' Like CControl, Parent starts as a placeholder object rather than Nothing.
    ''' </summary>
    Private mParent As Object = New Object
    Private mstrName As String
    Private mstrHeader As String

    ''' <summary>
    ''' Name and Header fall back to each other's field rather than property, so neither recurses.
    ''' The fallback is returned but not stored, and both return Nothing when neither is set.
    ''' </summary>
    Public Property Name() As String
        Get
            If String.IsNullOrEmpty(mstrName) Then
                Return mstrHeader
            Else
                Return mstrName
            End If
        End Get
        Set(ByVal Value As String)
            mstrName = Value
        End Set
    End Property

    Public Property Header() As String
        Get
            If String.IsNullOrEmpty(mstrHeader) Then
                Return mstrName
            Else
                Return mstrHeader
            End If
        End Get
        Set(ByVal Value As String)
            mstrHeader = Value
        End Set
    End Property

    Public Property Controls() As Collection
        Get
            Return mCol
        End Get
        Set(ByVal Value As Collection)
            mCol = Value
        End Set
    End Property

    Public Property Parent() As Object
        Get
            Return mParent
        End Get
        Set(ByVal Value As Object)
            mParent = Value
        End Set
    End Property

    Public Sub AddControl(ByRef rctl As CMenuItem)
        mCol.Add(rctl)
    End Sub

End Class
