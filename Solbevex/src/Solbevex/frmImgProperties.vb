Namespace Solbevex
Friend Class frmImgProperties
    Inherits System.Windows.Forms.Form

#Region "Class Variables"
    Private m_objImage As HtmlElement
    Private m_Cancelled As Boolean
    Private m_ResetImage As Boolean
#End Region

    Public Event ConfigurationError As ConfigurationErrorEventHandler

    Public Sub New(ByVal LanguageFile As String)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

        If LanguageFile <> "" Then
            Dim localize As New ToolbarConfig.MenuConfigLoader
            ' Errors from localize are re-raised as this form's own ConfigurationError.
            AddHandler localize.ErrorOccurred, Sub(errSource As String, errDesc As String) RaiseEvent ConfigurationError(errSource, errDesc)
            localize.ApplyConfigToForm(LanguageFile, Me)
            localize = Nothing
        End If

    End Sub

#Region "Properties"
    Public ReadOnly Property ResetImage() As Boolean
        Get
            Return m_ResetImage
        End Get
    End Property

    Public ReadOnly Property UserCancelled() As Boolean
        Get
            Return m_Cancelled
        End Get
    End Property

    Public Property objImage() As HtmlElement
        Get
            Return Me.m_objImage
        End Get
        Set(ByVal Value As HtmlElement)
            Me.m_objImage = Value
        End Set
    End Property
#End Region

#Region "Event Handlers"
    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        m_Cancelled = True
        ' A dialog result rather than Close keeps the form alive, so the caller can still read
        ' UserCancelled, ResetImage and the fields.
        DialogResult = DialogResult.Cancel
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        m_Cancelled = False
        DialogResult = DialogResult.OK
    End Sub

    Private Sub cmdReset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdReset.Click
        txtHeight.Text = ""
        txtWidth.Text = ""
        ' Both size boxes are emptied before the caller sees ResetImage.
        m_ResetImage = True
        DialogResult = DialogResult.OK
    End Sub

    ''' <summary>
    ''' Val reads only the leading number and turns other text into 0, and Math.Round rounds halves
    ''' to even, so 2.5 becomes 2.
    ''' </summary>
    Private Sub txtHeight_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtHeight.Leave
        'Remove decimal places
        txtHeight.Text = Math.Round(Val(txtHeight.Text))
        ' The Tags of both boxes are used as the original size, e.g. Tags 200 wide and 100 high
        ' with a new height of 150 give a width of 200*150/100 = 300.
        If chkConstrainProportions.Checked Then
            'As we constrain proportions, any change in the height, equals the %.
            'So if we increase the height by 50%, we also increase the width by 50%.
            'To calculate the width, use the ratio of the original image
            txtWidth.Text = Math.Round(txtWidth.Tag * txtHeight.Text / txtHeight.Tag)
        End If
    End Sub

    ''' <summary>
    ''' The sizes shown on opening are the proportions that the size boxes keep; with either one
    ''' unknown there are none to keep.
    ''' </summary>
    Private Sub frmImgProperties_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        txtHeight.Tag = Val(txtHeight.Text)
        txtWidth.Tag = Val(txtWidth.Text)
        chkConstrainProportions.Checked = txtHeight.Tag > 0 AndAlso txtWidth.Tag > 0
    End Sub

    Private Sub txtWidth_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtWidth.Leave
        'Remove decimal places
        txtWidth.Text = Math.Round(Val(txtWidth.Text))
        If chkConstrainProportions.Checked Then
            ' With Tags 200 wide and 100 high, a new width of 50 gives a height of 100*50/200 =
            ' 25.
            txtHeight.Text = Math.Round(txtHeight.Tag * txtWidth.Text / txtWidth.Tag)
        End If
    End Sub
#End Region

    Public Delegate Sub ConfigurationErrorEventHandler(ByVal ErrSource As String, ByVal ErrDesc As String)
End Class
End Namespace
