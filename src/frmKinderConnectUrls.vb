' A form for viewing and editing two HTTPS URLs for one school, a provider URL and a service URL,
' each stored as an extras-data record. On load, both records are fetched into the text boxes. The
' loaded text is captured as a snapshot string and in each box's Tag, and the state combo is
' preselected to match the stored pair. The user can pick a state preset or keep custom values. On
' exit, changed values must pass the https and clear-confirmation checks before both records are
' saved and copied into KinderConnectProviderUrl and KinderConnectServiceUrl.
Imports System.Net.Http
Imports System.Web.Script.Serialization
Imports KinderConnect.KinderConnectShared

Public Class frmKinderConnectUrls
    Private schoolId As Integer
    Private providerExtraDataRecord As ExtrasDataRecord
    Private serviceExtraDataRecord As ExtrasDataRecord
    ''' <summary>
    ''' Snapshot of both boxes taken during LoadData, compared by IsDirty to decide whether exit
    ''' needs to validate and save.
    ''' </summary>
    Private originalValue As String
    ''' <summary>
    ''' Once the user answers Yes to any clear prompt, this stays True, so every later clear check
    ''' on this form returns True without asking again.
    ''' </summary>
    Private isClearConfirmed As Boolean

    ''' <summary>
    ''' Stored values kept when they match no preset, so choosing "Custom URLs" can put them back
    ''' after a preset has overwritten the boxes.
    ''' </summary>
    Private provider As String
    Private service As String

    Const CustomValuesDropDownText As String = "Custom URLs"
    Const CustomValuesMsg As String = "Note: Custom URL values have been entered!"
    Const CustomValuesOverwriteMsg As String = "Note: Custom URL values will be overwritten!"

    Public Sub New(schoolId As Integer)
        ' This call is required by the designer.
        InitializeComponent()

        Me.schoolId = schoolId
    End Sub
    Private Sub frmKinderConnectUrls_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        LoadData()
    End Sub
    ''' <summary>
    ''' Puts focus on the first empty URL box, or on Exit when both boxes are filled.
    ''' </summary>
    Private Sub frmKinderConnectUrls_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        If String.IsNullOrEmpty(txtProviderUrl.Text) Then
            txtProviderUrl.Focus()
        Else
            If String.IsNullOrEmpty(txtServiceUrl.Text) Then
                txtServiceUrl.Focus()
            Else
                btnExit.Focus()
            End If
        End If
    End Sub
    ''' <summary>
    ''' The combo items must be added before SelectStateBasedOnSavedData runs, because it selects
    ''' presets by index 0 to 4 in this order.
    ''' </summary>
    Private Sub LoadData()
        cmbSelectState.Items.Add("New York")
        cmbSelectState.Items.Add("Missouri")
        cmbSelectState.Items.Add("Louisiana")
        cmbSelectState.Items.Add("Arizona")
        cmbSelectState.Items.Add("Texas")

        ' Load Provider Url.
        providerExtraDataRecord = LoadValueFromExtrasData(RecType.RECTYPE_KC_PROVIDER_URL, PROVIDER_URL_KEYVALUE, txtProviderUrl)

        ' Load Service Url.
        serviceExtraDataRecord = LoadValueFromExtrasData(RecType.RECTYPE_KC_SERVICE_URL, SERVICE_URL_KEYVALUE, txtServiceUrl)

        ' Capture the state of the data.
        originalValue = GetDataStateString()

        ' Save the original starting position which we'll use to confirm a clear.
        txtProviderUrl.Tag = txtProviderUrl.Text
        txtServiceUrl.Tag = txtServiceUrl.Text

        ' Runs after the snapshot is taken. Selecting an item fires SelectedIndexChanged, which
        ' rewrites the boxes, but only with values equal to the stored ones, so the form is not
        ' dirty right after load.
        SelectStateBasedOnSavedData()
    End Sub
    ''' <summary>
    ''' A non-empty result must contain keyValue, or the Dictionary indexer throws
    ''' KeyNotFoundException. That case, and any other failure, is reported and replaced by a blank
    ''' record. An empty result gives a blank record silently, and in both cases the text box keeps
    ''' its text.
    ''' </summary>
    Private Function LoadValueFromExtrasData(recordToLoad As RecType, keyValue As String, uiTextBox As TextBox) As ExtrasDataRecord
        Dim extrasDataRecord As ExtrasDataRecord

        Try
            Dim extrasDataDictionary As Dictionary(Of String, ExtrasDataRecord) = StoredProcedures.GetExtrasDataRecords(recordToLoad)

            If extrasDataDictionary.Count > 0 Then
                extrasDataRecord = extrasDataDictionary(keyValue)
                uiTextBox.Text = extrasDataRecord.Data1
            Else
                extrasDataRecord = NewExtrasDataUrlRecord(recordToLoad, keyValue)
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "LoadandValidateURLFromExtrasData", MessageBoxButtons.OK, MessageBoxIcon.Error)
            extrasDataRecord = NewExtrasDataUrlRecord(recordToLoad, keyValue)
        End Try

        Return extrasDataRecord
    End Function
    ''' <summary>
    ''' Builds an unsaved record with primary key 0, empty Data1 and Data2, and this form's school
    ''' id. SaveData can then persist a URL that had no stored record.
    ''' </summary>
    Private Function NewExtrasDataUrlRecord(recordToLoad As RecType, keyValue As String) As ExtrasDataRecord
        Dim extrasDataRecord As New ExtrasDataRecord
        extrasDataRecord.ExtrasDataId_Pk = 0
        extrasDataRecord.ExtraID = EXTRA_ID
        extrasDataRecord.RecordType = CByte(recordToLoad)
        extrasDataRecord.SchoolId = schoolId
        extrasDataRecord.KeyValue = keyValue
        extrasDataRecord.Data1 = ""
        extrasDataRecord.Data2 = ""

        Return extrasDataRecord
    End Function
    Private Sub btnExit_Click(sender As Object, e As EventArgs) Handles btnExit.Click
        txtProviderUrl.Text = txtProviderUrl.Text.Trim()
        txtServiceUrl.Text = txtServiceUrl.Text.Trim()

        If IsDirty() Then
            ' AndAlso stops at the first failing check, which has already shown its message and
            ' moved focus, and the form stays open. The provider box is checked before the service
            ' box.
            If ValidateUrl(txtProviderUrl) AndAlso ValidateUrl(txtServiceUrl) AndAlso ConfirmValueCleared(txtProviderUrl) AndAlso ConfirmValueCleared(txtServiceUrl) Then
                SaveData()
            Else
                Return
            End If
        End If

        ' Reached when nothing changed or after SaveData. A save error is shown inside SaveData
        ' and the form still closes.
        Close()
    End Sub
    Private Function ValidateUrl(uiTextBox As TextBox) As Boolean
        Try
            If Not String.IsNullOrEmpty(uiTextBox.Text) AndAlso New Uri(uiTextBox.Text).Scheme.ToLower <> "https" Then
                MessageBox.Show(Me, "URL must begin with https.", "Save", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                uiTextBox.Focus()
                Return False
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Save", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            uiTextBox.Focus()
            Return False
        End Try

        Return True
    End Function
    Private Function ConfirmValueCleared(uiTextBox As TextBox) As Boolean
        If isClearConfirmed Then
            Return True
        End If

        If Not String.IsNullOrEmpty(uiTextBox.Tag.ToString()) AndAlso String.IsNullOrEmpty(uiTextBox.Text) Then
            If MessageBox.Show(Me, "You have cleared a value, is this really what you want", "Save", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No Then
                uiTextBox.Focus()
                isClearConfirmed = False
                Return False
            End If
            isClearConfirmed = True
        End If

        Return True
    End Function
    ''' <summary>
    ''' The provider record is saved and published before the service record. If the provider save
    ''' throws, the service record is neither saved nor published.
    ''' </summary>
    Private Sub SaveData()
        Try
            SaveUrlExtraDataRecord(providerExtraDataRecord)
            KinderConnectProviderUrl = providerExtraDataRecord.Data1
            SaveUrlExtraDataRecord(serviceExtraDataRecord)
            KinderConnectServiceUrl = serviceExtraDataRecord.Data1

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Save", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' The record's RecordType decides which text box fills Data1. A record of any other type is
    ''' saved with its Data1 unchanged.
    ''' </summary>
    Private Sub SaveUrlExtraDataRecord(urlRecord As ExtrasDataRecord)
        If urlRecord IsNot Nothing Then
            If urlRecord.RecordType = RecType.RECTYPE_KC_PROVIDER_URL Then
                urlRecord.Data1 = txtProviderUrl.Text
            End If
            If urlRecord.RecordType = RecType.RECTYPE_KC_SERVICE_URL Then
                urlRecord.Data1 = txtServiceUrl.Text
            End If

            StoredProcedures.SaveKinderConnectUrl(urlRecord, schoolId)
        End If
    End Sub
    Private Function GetDataStateString() As String
        ' Joins the two box values into one string so IsDirty can compare both with a single
        ' comparison.
        Return txtProviderUrl.Text + "-" + txtServiceUrl.Text
    End Function
    Private Function IsDirty() As Boolean
        Return originalValue <> GetDataStateString()
    End Function

    ''' <summary>
    ''' Each preset fills both boxes with that state's constants. If stored custom values exist,
    ''' which is when the label is visible, the label changes to the overwrite warning. Choosing
    ''' "Custom URLs" restores the values saved at load and the original note.
    ''' </summary>
    Private Sub cmbSelectState_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbSelectState.SelectedIndexChanged
        If cmbSelectState.Text = "New York" Then
            txtProviderUrl.Text = Constants.NewYorkProviderProd
            txtServiceUrl.Text = Constants.NewYorkApiProd

            If lblCustomValues.Visible = True Then
                lblCustomValues.Text = CustomValuesOverwriteMsg
            End If
        End If

        If cmbSelectState.Text = "Missouri" Then
            txtProviderUrl.Text = Constants.MissouriProviderProd
            txtServiceUrl.Text = Constants.MissouriApiProd

            If lblCustomValues.Visible = True Then
                lblCustomValues.Text = CustomValuesOverwriteMsg
            End If
        End If

        If cmbSelectState.Text = "Louisiana" Then
            txtProviderUrl.Text = Constants.LouisianaProviderProd
            txtServiceUrl.Text = Constants.LouisianaApiProd

            If lblCustomValues.Visible = True Then
                lblCustomValues.Text = CustomValuesOverwriteMsg
            End If
        End If

        If cmbSelectState.Text = "Arizona" Then
            txtProviderUrl.Text = Constants.ArizonaProviderProd
            txtServiceUrl.Text = Constants.ArizonaApiProd

            If lblCustomValues.Visible = True Then
                lblCustomValues.Text = CustomValuesOverwriteMsg
            End If
        End If

        If cmbSelectState.Text = "Texas" Then
            txtProviderUrl.Text = Constants.TexasProviderProd
            txtServiceUrl.Text = Constants.TexasApiProd

            If lblCustomValues.Visible = True Then
                lblCustomValues.Text = CustomValuesOverwriteMsg
            End If
        End If

        If cmbSelectState.Text = CustomValuesDropDownText Then
            txtProviderUrl.Text = provider
            txtServiceUrl.Text = service

            lblCustomValues.Text = CustomValuesMsg
        End If

    End Sub
    ''' <summary>
    ''' Compares the stored Data1 pair with each state's constant pair, and both must match. The
    ''' indexes assume the item order from LoadData, so reordering those items means changing these
    ''' numbers too.
    ''' </summary>
    Private Sub SelectStateBasedOnSavedData()
        lblCustomValues.Visible = False
        cmbSelectState.SelectedIndex = -1

        If providerExtraDataRecord.Data1 = Constants.NewYorkProviderProd AndAlso
            serviceExtraDataRecord.Data1 = Constants.NewYorkApiProd Then

            cmbSelectState.SelectedIndex = 0
        End If

        If providerExtraDataRecord.Data1 = Constants.MissouriProviderProd AndAlso
            serviceExtraDataRecord.Data1 = Constants.MissouriApiProd Then

            cmbSelectState.SelectedIndex = 1
        End If

        If providerExtraDataRecord.Data1 = Constants.LouisianaProviderProd AndAlso
            serviceExtraDataRecord.Data1 = Constants.LouisianaApiProd Then

            cmbSelectState.SelectedIndex = 2
        End If

        If providerExtraDataRecord.Data1 = Constants.ArizonaProviderProd AndAlso
            serviceExtraDataRecord.Data1 = Constants.ArizonaApiProd Then

            cmbSelectState.SelectedIndex = 3
        End If

        If providerExtraDataRecord.Data1 = Constants.TexasProviderProd AndAlso
            serviceExtraDataRecord.Data1 = Constants.TexasApiProd Then

            cmbSelectState.SelectedIndex = 4
        End If

        ' "Custom URLs" is added only when no preset matched and at least one stored URL is
        ' non-empty. If both are empty, nothing is selected and the label stays hidden.
        If cmbSelectState.SelectedIndex = -1 AndAlso (Not String.IsNullOrEmpty(providerExtraDataRecord.Data1) Or Not String.IsNullOrEmpty(serviceExtraDataRecord.Data1)) Then

            cmbSelectState.Items.Add(CustomValuesDropDownText)
            lblCustomValues.Visible = True
            lblCustomValues.Text = CustomValuesMsg

            ' These must be set before the selection on the next lines, because the
            ' SelectedIndexChanged handler reads them to fill the boxes.
            provider = providerExtraDataRecord.Data1
            service = serviceExtraDataRecord.Data1

            cmbSelectState.SelectedIndex = cmbSelectState.Items.Count - 1
        End If

    End Sub
End Class
