Imports System.Runtime.InteropServices 'GuidAttribute

'=============================================================================
'
'                               PageAbout.vb 
'
'=============================================================================
<GuidAttribute("380D72FF-E072-4b43-8480-4ED61278D985")> _
Partial Public Class PageAbout
    Implements CPLPageCommon

    Private m_Owner As CPLPageOwner

    '-------------------------------------------------------------------------

    Public Sub New()
        MyBase.New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' This call provides a hook for you to add your own initialization code.
        Me.InitializeComponentEx()

        ' Fill the fields with blanks before any owner exists; the Owner setter fills them again
        ' from the owner.
        Me.LoadDefaultStrings()
    End Sub

    'The user control designer does not support adding your own initialization code
    'below the call to InitializeComponent.   Instead, you must manually add it to
    'the New function above.  Do NOT attempt to modify the InitializeComponent code
    'with the code editor as you will lose any code you have added to the New function.
    Private Sub InitializeComponentEx()
    End Sub

    '-------------------------------------------------------------------------

    Public Property Owner() As CPLPageOwner Implements CPLPageCommon.Owner
        Get
            Return Me.m_Owner
        End Get
        Set(ByVal Value As CPLPageOwner)
            Me.m_Owner = Value
            ' Reload the fields from the new owner, which empties them again if Nothing is
            ' assigned. Then raise VisibleChanged with a null argument, so its handlers must not
            ' read e.
            Me.LoadDefaultStrings()

            ' Tell this page to update itself based on Owner's information.
            Me.OnVisibleChanged(Nothing)
        End Set
    End Property


    ''' <summary>
    ''' Does nothing here, so owner data that changes later is not shown until Owner is assigned
    ''' again.
    ''' </summary>
    Public Sub UpdateUI(ByVal forceUpdate As Boolean) Implements CPLPageCommon.UpdateUI
    End Sub

    Public Sub CalibrationNotify() Implements CPLPageCommon.CalibrationNotify
    End Sub

    '-------------------------------------------------------------------------

    Protected Shadows Sub OnParentChanged(ByVal e As System.EventArgs)
        MyBase.OnParentChanged(e)
    End Sub
    
    Private Sub LoadDefaultStrings()
        ' The vendor title is the same fixed text in both branches; the owner never supplies it.
        If Me.m_Owner Is Nothing Then
            TextGUID.Text = ""
            TextVersion.Text = ""
            TextPort.Text = ""
            TextProduct.Text = ""
            LabelVendor.Text = "400-JYP62U Series Gamepad"
        Else
            TextGUID.Text = Me.m_Owner.InstanceGuid
            TextVersion.Text = Me.m_Owner.StringVersion
            TextPort.Text = Me.m_Owner.PortDisplayName
            TextProduct.Text = Me.m_Owner.ProductName
            LabelVendor.Text = "400-JYP62U Series Gamepad"
        End If
    End Sub

    Private Sub LabelVendor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LabelVendor.Click

    End Sub

    Private Sub PageAbout_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

End Class
