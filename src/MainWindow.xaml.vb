Imports Microsoft.Win32
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media.Animation
Imports System.Xml
Imports System.IO

''' <summary>
''' Main window for loading Virtual PC configuration files, editing each one's BIOS date and
''' host time sync, and launching it. One file is handled at a time, stepping through the
''' selection with VMIndex.
''' </summary>
Class MainWindow

    Dim expand As Storyboard
    Dim collapse As Storyboard
    ''' <summary>
    ''' SyncDisabled, IsBranded and BIOSNodeFound are set by ReadVMC and read by ApplyVMC and
    ''' RestoreVMC, so they describe the file as it was last read, not as it is on disk when
    ''' changes are applied.
    ''' </summary>
    Dim SyncDisabled As Boolean = False
    Dim IsBranded As Boolean = False
    Dim BIOSNodeFound As Boolean
    Dim xmldoc As XmlDocument
    Dim xmlnode As XmlNode
    Dim cmos As String
    ''' <summary>
    ''' filepaths and filenames are filled together from one dialog result and share indexes;
    ''' VMIndex points into both.
    ''' </summary>
    Dim filepaths() As String
    Dim filenames() As String
    Dim VMCount As Integer
    Dim currentPath As String
    Dim currentName As String
    Dim currentDate As Date
    Dim VMIndex As Integer

    Private Sub btnBrowse_Click(sender As Object, e As RoutedEventArgs) Handles btnBrowse.Click
        'Create an instance to OpenFileDialog
        Dim fileDialog As OpenFileDialog = New OpenFileDialog()

        'Set our InitialDirectory to My Virtual Machines
        fileDialog.DefaultExt = ".vmc"
        fileDialog.Title = "Select virtual machines..."
        fileDialog.RestoreDirectory = False
        fileDialog.Multiselect = True
        fileDialog.InitialDirectory = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments), "My Virtual Machines")
        fileDialog.Filter = "Virtual Machine Configurations|*.vmc|All files|*.*"

        'Show dialog and if user clicks "OK",
        'Populate the txtVirtualMachine with the VMC paths
        If fileDialog.ShowDialog = True Then
            txtVirtualMachine.Clear()
            ' SafeFileNames holds bare names in the same order as FileNames, so index i names
            ' the file at filepaths(i).
            filenames = fileDialog.SafeFileNames
            filepaths = fileDialog.FileNames
            VMCount = filepaths.Count
            VMIndex = 0
            currentPath = filepaths.GetValue(VMIndex)
            currentName = filenames.GetValue(VMIndex)
            ' Walks backwards and prepends each path, so the box lists paths in selection
            ' order, each followed by "; ". For example, a and b give "a; b; ".
            Dim i As Integer = VMCount
            While i > 0
                txtVirtualMachine.Text = filepaths.GetValue(i - 1) + "; " + txtVirtualMachine.Text
                i = i - 1
            End While
            ReadVMC()
        End If
    End Sub

    ''' <summary>
    ''' Loads currentPath, fills the information panel and sets the state flags. Any failure
    ''' hides the editing controls and reports ERR006 for IO errors or ERR002 for anything else.
    ''' </summary>
    Private Sub ReadVMC()
        'Try reading the VMC file
        Try
            'Create new instance to XmlDocument
            xmldoc = New XmlDocument
            'Load the current VMC path
            xmldoc.Load(currentPath)
            'Create a new XmlNode and load the "bios" node
            xmlnode = xmldoc.SelectSingleNode("/preferences/hardware/bios")
            'Check if the "bios" node exists
            If IsNothing(xmlnode) = True Then
                'If this VMC file does not have the "bios" node
                BIOSNodeFound = False
                ' Without the bios node the date cannot be read or written, so the picker is
                ' disabled and ApplyVMC skips SetDate.
                MessageBox.Show("The BIOS node, which is needed for setting the BIOS date, was not found in selected VMC file. " &
                                "Virtual PC Toolkit can only disable date sync until this node is created by Virtual PC.",
                                "Warning", MessageBoxButton.OK, MessageBoxImage.Exclamation)
                datePicker.IsEnabled = False
            Else
                'If this VMC file has the "bios" node
                'Load the "cmos" node into our cmos variable
                BIOSNodeFound = True
                datePicker.IsEnabled = True
                ' Whenever bios exists, cmos and time_bytes are expected under it; a missing
                ' child ends up in the catch as ERR002.
                xmlnode = xmldoc.SelectSingleNode("/preferences/hardware/bios/cmos")
                cmos = xmlnode.InnerText
                Dim time As Date
                'Load the "time_bytes" node
                xmlnode = xmldoc.SelectSingleNode("/preferences/hardware/bios/time_bytes")
                'Format the value retrieved from "time_bytes" node to our understanding
                Dim timeBytes As String = xmlnode.InnerText
                ' Builds ddMMyyyy from day and month at time_bytes chars 14-17, the century at
                ' cmos chars 72-73, and the two-digit year at time_bytes chars 18-19. For
                ' example, time_bytes "00000000000000251208" with "20" in cmos gives
                ' "25122008", which is 25 Dec 2008.
                Dim dateText As String = timeBytes.Substring(14, 4) & cmos.Substring(72, 2) & timeBytes.Substring(18, 2)
                ' Text that is not a valid date throws FormatException, which is reported as
                ' ERR002.
                time = DateTime.ParseExact(dateText, "ddMMyyyy", Nothing)
                'Load the date to our DatePicker
                datePicker.SelectedDate = time
                'Set our date variable, used later by the confirmation message
                currentDate = time
            End If
            'Create a new XmlNode and load the "components" node
            xmlnode = xmldoc.SelectSingleNode("/preferences/integration/microsoft/components")
            ' Only the presence of the components node counts as sync disabled; its content is
            ' not inspected. Restore is offered only in that case, which RestoreVMC relies on.
            If IsNothing(xmlnode) = True Then
                SyncDisabled = False
                btnRestore.Visibility = Visibility.Hidden
            Else
                SyncDisabled = True
                btnRestore.Visibility = Visibility.Visible
            End If
            'Check if the VMC is branded with Virtual PC Toolkit
            xmlnode = xmldoc.SelectSingleNode("/preferences/properties/modifier/name")
            ' modifier/name must exist, otherwise the null node throws and the read fails.
            If xmlnode.InnerXml = "Virtual PC Toolkit" Then
                'If the VMC is branded with Virtual PC Toolkit
                IsBranded = True
            Else
                'If the VMC is not branded with Virtual PC Toolkit
                IsBranded = False
            End If
            'Check if the VMC file has a OS node
            xmlnode = xmldoc.SelectSingleNode("/preferences/integration/microsoft/version")
            If IsNothing(xmlnode) Then
                'If not, show "Unknown"
                lblOS1.Content = "Unknown"
            Else
                'Load our OS nodes
                xmlnode = xmldoc.SelectSingleNode("/preferences/integration/microsoft/version/guest_os/short_name")
                ' When version exists, both short_name and build_number are expected under it.
                Dim os As String = xmlnode.InnerXml
                xmlnode = xmldoc.SelectSingleNode("/preferences/integration/microsoft/version/guest_os/build_number")
                Dim buildnumber As String = xmlnode.InnerXml
                'Show OS in the lblOS1
                If os = "" Then
                    lblOS1.Content = "Unknown"
                Else
                    lblOS1.Content = os + " " + buildnumber
                End If
            End If
            'Set the lblVMName1 content to the VM name without its extension
            'and add tooltips
            lblVMName1.Content = IO.Path.GetFileNameWithoutExtension(currentName)
            lblVMName1.ToolTip = lblVMName1.Content
            lblOS1.ToolTip = lblOS1.Content
            ' The Boolean shows as "True" or "False".
            lblSyncDisabled1.Content = SyncDisabled
            'Show GroupBoxes and buttons used for modifying
            gbxInfo.Visibility = Visibility.Visible
            btnReload.Visibility = Visibility.Visible
            btnReload.ToolTip = "Reload"
            btnApply.Visibility = Visibility.Visible
            cbxBackup.Visibility = Visibility.Visible
            'Begin storyboard to show groupboxes and buttons with an animation
            Me.BeginStoryboard(expand)
        Catch ex As Exception
            'If an unknown error occurs, hide GroupBoxes and buttons used for modifying
            cbxBackup.Visibility = Visibility.Hidden
            btnApply.Visibility = Visibility.Hidden
            btnStart.Visibility = Visibility.Hidden
            btnRestore.Visibility = Visibility.Hidden
            gbxInfo.Visibility = Visibility.Hidden
            'Begin storyboard to hide groupboxes and buttons with an animation
            Me.BeginStoryboard(collapse)
            ' FileNotFoundException and DirectoryNotFoundException derive from IOException, so
            ' a missing file also gets the ERR006 message.
            If TypeOf ex Is IO.IOException Then
                MessageBox.Show("Virtual PC Toolkit cannot read this virtual machine because the file is currently in use or no longer exists. Make sure the selected virtual machine is not running and its VMC file is still there, then try again." & vbCrLf & vbCrLf &
                                "Name: ERR006_VMC_READ_FAILED_FILE",
                                "Error", MessageBoxButton.OK, MessageBoxImage.Error)
            Else
                MessageBox.Show("Virtual PC Toolkit has encountered an error. Please provide the following details to the developer:" & vbCrLf & vbCrLf &
                                "Name: ERR002_VMC_READ_FAILED_OTHER" & vbCrLf &
                                "Message: " & ex.Message & vbCrLf &
                                "Source: " & ex.StackTrace,
                                "Error", MessageBoxButton.OK, MessageBoxImage.Error)
            End If
        End Try
    End Sub

    Private Sub btnApply_Click(sender As Object, e As RoutedEventArgs) Handles btnApply.Click
        ApplyVMC()
    End Sub

    ''' <summary>
    ''' Applies the date, disables host time sync and brands the file at currentPath, then saves
    ''' it and moves on to the next selected file. Each click processes exactly one file.
    ''' </summary>
    Private Sub ApplyVMC()
        ' The document is reloaded from disk here, so SetDate and the edits below work on
        ' fresh content, not on what ReadVMC loaded.
        Try
            'Create a path of old VMC file to use in case of backup
            Dim oldvmcpath As String = currentPath + ".old"
            'Create new instance to XmlDocument
            xmldoc = New XmlDocument
            'Load the current VMC path
            xmldoc.Load(currentPath)
            'If the Backup checkbox is checked, backup the VMC file
            If cbxBackup.IsChecked = True Then
                ' The copy is taken after a successful Load and before Save, so the .old file
                ' holds the pre-edit content. Overwrite is on, so only one backup per file is
                ' kept.
                File.Copy(currentPath, oldvmcpath, True)
            End If
            'If the "bios" node exists, set the date
            If BIOSNodeFound = True Then
                ' Answering No in SetDate only skips the date; sync and branding changes are
                ' still saved below.
                SetDate()
            End If
            'If the feature related to the VMC has already been
            'enabled or disabled, skip it
            If SyncDisabled = True Then
            Else
                'Load the "components" node
                xmlnode = xmldoc.SelectSingleNode("/preferences/integration/microsoft/components")
                'Create new element called "components"
                Dim addelement = xmldoc.CreateElement("components")
                'Put elements inside
                addelement.InnerXml = "<host_time_sync><enabled type=""boolean"">false</enabled></host_time_sync>"
                'Load the parent node
                xmlnode = xmldoc.SelectSingleNode("/preferences/integration/microsoft")
                'Append the new "components" element
                xmlnode.AppendChild(addelement)
            End If
            'If the VMC has already been branded with Virtual PC Toolkit brand
            If IsBranded = True Then
            Else
                'Load the "name" node
                xmlnode = xmldoc.SelectSingleNode("/preferences/properties/modifier/name")
                'Set its text to Virtual PC Toolkit
                xmlnode.InnerText = "Virtual PC Toolkit"
                'Load the "build" node
                xmlnode = xmldoc.SelectSingleNode("/preferences/properties/modifier/build")
                'Set the build number as our version
                xmlnode.InnerText = My.Application.Info.Version.ToString
            End If
            'Save the VMC file
            xmldoc.Save(currentPath)
            'If user has selected only one file or the last selected file has been processed
            If VMCount = 1 Or VMIndex = VMCount - 1 Then
                'Show a success message
                MessageBox.Show("All virtual machines have been successfully edited.", "Success", MessageBoxButton.OK, MessageBoxImage.Information)
                'Dump an updated "block" of information of the current VMC file
                ReadVMC()
            Else
                'Show another success message after the file is processed
                MessageBox.Show("Selected virtual machine was successfully edited.", "Success", MessageBoxButton.OK, MessageBoxImage.Information)
                'Set our VMC path to the next file
                currentName = filenames.GetValue(VMIndex + 1)
                ' VMIndex + 1 is in range because the last index was handled above. VMIndex
                ' itself is advanced only after ReadVMC returns.
                currentPath = filepaths.GetValue(VMIndex + 1)
                'Dump an updated "block" of information of the VMC file encountered
                ReadVMC()
                'Increase VMIndex by 1 for correct handling of multiple VMC files
                VMIndex = VMIndex + 1
            End If
        Catch ex As Exception
            ' Reports ERR007 for IO errors, including a file in use or missing, and ERR003 for
            ' anything else.
            If TypeOf ex Is IO.IOException Then
                MessageBox.Show("Virtual PC Toolkit cannot modify this virtual machine because the file is currently in use or no longer exists. Make sure the selected virtual machine is not running and its VMC file is still there, then try again." & vbCrLf & vbCrLf &
                                "Name: ERR007_VMC_APPLY_FAILED_FILE",
                                "Error", MessageBoxButton.OK, MessageBoxImage.Error)
            Else
                MessageBox.Show("Virtual PC Toolkit has encountered an error. Please provide the following details to the developer:" & vbCrLf & vbCrLf &
                                "Name: ERR003_VMC_APPLY_FAILED_OTHER" & vbCrLf &
                                "Message: " & ex.Message & vbCrLf &
                                "Source: " & ex.StackTrace,
                                "Error", MessageBoxButton.OK, MessageBoxImage.Error)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Rewrites the date fields in the xmldoc loaded by ApplyVMC without saving it; the caller
    ''' saves. Requires a selected date, which holds because Apply is shown only when one is
    ''' set.
    ''' </summary>
    Private Sub SetDate()
        'Set our newdate variable
        Dim newdate As Date = datePicker.SelectedDate
        ' Six characters, for example 25 Dec 2008 gives "251208". Prefixed with 14 zeros, they
        ' land at chars 14-19, the positions ReadVMC reads back.
        Dim time_bytes As String = Format(newdate, "ddMMyy")
        'Show a confirmation messagebox to user and
        'If user clicks "Yes", process and save VMC file
        Dim msgboxResult As MessageBoxResult = MessageBox.Show("Please verify the information below before proceeding." & vbCrLf & vbCrLf &
               "Virtual Machine: " & currentName & vbCrLf &
               "OS name and version: " & lblOS1.Content & vbCrLf &
               "Current date: " & currentDate & vbCrLf &
               "New date: " & newdate & vbCrLf &
               "Disabled date sync: " & SyncDisabled & vbCrLf &
               "Create backup: " & cbxBackup.IsChecked & vbCrLf & vbCrLf &
               "Do you wish to continue?",
               "Question", MessageBoxButton.YesNo, MessageBoxImage.Question)
        ' Any result other than No, including Yes, goes ahead with the date change.
        If msgboxResult <> MessageBoxResult.No Then
            'Load the "cmos" node
            xmlnode = xmldoc.SelectSingleNode("/preferences/hardware/bios/cmos")
            'Set cmos variable to "cmos" node's inner text
            cmos = xmlnode.InnerText
            'Replace part of old date data with new date data
            xmlnode.InnerText = cmos.Substring(0, 72) & newdate.Year.ToString.Substring(0, 2) & cmos.Substring(74, 410)
            'Load the "time_bytes" node
            xmlnode = xmldoc.SelectSingleNode("/preferences/hardware/bios/time_bytes")
            'Add new date data to the new custom date signature
            xmlnode.InnerText = "00000000000000" & time_bytes
        End If
    End Sub

    ''' <summary>
    ''' Enter re-reads the first file of the last Browse selection; the typed text itself is not
    ''' parsed into paths, so before any Browse selection Enter does nothing.
    ''' </summary>
    Private Sub txtVirtualMachine_KeyDown(sender As Object, e As Input.KeyEventArgs) Handles txtVirtualMachine.KeyDown
        'If user hits Enter on the txtVirtualMachine, the textbox is not empty
        'and files have been selected
        If e.Key = Input.Key.Enter And Not String.IsNullOrEmpty(txtVirtualMachine.Text) And
                Not String.IsNullOrWhiteSpace(txtVirtualMachine.Text) And Not IsNothing(filenames) Then
            VMIndex = 0
            'Begin to read the VMC file
            currentName = filenames.GetValue(VMIndex)
            currentPath = filepaths.GetValue(VMIndex)
            ReadVMC()
        End If
    End Sub

    ''' <summary>
    ''' Any edit to the box, including the fill done by Browse, shows Reload, Backup and Start.
    ''' </summary>
    Private Sub txtVirtualMachine_TextChanged(sender As Object, e As TextChangedEventArgs) Handles txtVirtualMachine.TextChanged
        'When user changes the textbox, show the buttons for
        'reloading, backing up and starting the VMC
        btnReload.Visibility = Visibility.Visible
        cbxBackup.Visibility = Visibility.Visible
        btnStart.Visibility = Visibility.Visible
    End Sub

    ''' <summary>
    ''' Apply is shown only while the box has text and a date is selected.
    ''' </summary>
    Private Sub datePicker_SelectedDateChanged(sender As Object, e As SelectionChangedEventArgs) Handles datePicker.SelectedDateChanged
        'If the textbox is not Nothing OR empty AND a date is selected,
        'Show the apply button
        If Not String.IsNullOrWhiteSpace(txtVirtualMachine.Text) And Not IsNothing(datePicker.SelectedDate) And
            Not String.IsNullOrEmpty(txtVirtualMachine.Text) Then
            btnApply.Visibility = Visibility.Visible
        Else
            'If the textbox is Nothing or empty OR a date is not selected,
            'Hide the ability to apply changes
            btnApply.Visibility = Visibility.Hidden
        End If
    End Sub

    Private Sub btnRestore_Click(sender As Object, e As RoutedEventArgs) Handles btnRestore.Click
        RestoreVMC()
    End Sub

    ''' <summary>
    ''' Removes the components node, turning host time sync back on, brands the file, saves it
    ''' and steps to the next file like ApplyVMC. All failures are reported as ERR004.
    ''' </summary>
    Private Sub RestoreVMC()
        Try
            'Create a path of old VMC file to use in case of backup
            Dim oldvmcpath As String = currentPath + ".old"
            'Create new instance to XmlDocument
            xmldoc = New XmlDocument
            'Load the current VMC path
            xmldoc.Load(currentPath)
            'If the "Create backup" checkbox is ticked, process with backup method
            If cbxBackup.IsChecked = True Then
                File.Copy(currentPath, oldvmcpath, True)
            End If
            'Remove the "components" node and all its child nodes
            xmlnode = xmldoc.SelectSingleNode("/preferences/integration/microsoft")
            ' The whole components node is removed, including any children other than
            ' host_time_sync. The node must exist, which holds when Restore is reached through
            ' its button.
            xmlnode.RemoveChild(xmldoc.SelectSingleNode("/preferences/integration/microsoft/components"))
            'If the VMC is branded with Virtual PC Toolkit
            If IsBranded = True Then
            Else
                'If not, then process with branding
                'Load the "name" node
                xmlnode = xmldoc.SelectSingleNode("/preferences/properties/modifier/name")
                'Set its text to Virtual PC Toolkit
                xmlnode.InnerText = "Virtual PC Toolkit"
                'Load the "build" node
                xmlnode = xmldoc.SelectSingleNode("/preferences/properties/modifier/build")
                'Set the build number as our version
                xmlnode.InnerText = My.Application.Info.Version.ToString
            End If
            'Save the VMC file
            xmldoc.Save(currentPath)
            'If user has selected only one file or the last selected file has been processed
            If VMCount = 1 Or VMIndex = VMCount - 1 Then
                'Show a success message
                MessageBox.Show("All virtual machines have been successfully edited.", "Success", MessageBoxButton.OK, MessageBoxImage.Information)
                'Dump an updated "block" of information of the current VMC file
                ReadVMC()
            Else
                'Show another success message after the file is processed
                MessageBox.Show("Selected virtual machine was successfully restored to previous state.", "Success", MessageBoxButton.OK, MessageBoxImage.Information)
                'Set our VMC path to the next file
                currentName = filenames.GetValue(VMIndex + 1)
                currentPath = filepaths.GetValue(VMIndex + 1)
                'Dump an updated "block" of information of the VMC file encountered
                ReadVMC()
                'Increase VMIndex by 1 for correct handling of multiple VMC files
                VMIndex = VMIndex + 1
            End If
        Catch ex As Exception
            MessageBox.Show("Virtual PC Toolkit has encountered an error. Please provide the following details to the developer:" & vbCrLf & vbCrLf &
                            "Name: ERR004_VMC_RESTORE_FAILED_OTHER" & vbCrLf &
                            "Message: " & ex.Message & vbCrLf &
                            "Source: " & ex.StackTrace,
                            "Error", MessageBoxButton.OK, MessageBoxImage.Error)
        End Try
    End Sub

    Private Sub RestoreDate()
        'Set our newdate variable
        Dim newdate As Date = Date.Today
        Dim time_bytes As String = Format(newdate, "ddMMyy")
        'Show a confirmation messagebox to user and
        'If user clicks "Yes", process and save VMC file
        Dim msgboxResult As MessageBoxResult = MessageBox.Show("Please verify the information below before proceeding." & vbCrLf & vbCrLf &
               "Virtual Machine: " & currentName & vbCrLf &
               "OS name and version: " & lblOS1.Content & vbCrLf &
               "Current date: " & currentDate & vbCrLf &
               "New date: " & newdate & vbCrLf &
               "Disabled date sync: " & SyncDisabled & vbCrLf &
               "Create backup: " & cbxBackup.IsChecked & vbCrLf & vbCrLf &
               "Do you wish to continue?",
               "Question", MessageBoxButton.YesNo, MessageBoxImage.Question)
        If msgboxResult <> MessageBoxResult.No Then
            'Load the "cmos" node
            xmlnode = xmldoc.SelectSingleNode("/preferences/hardware/bios/cmos")
            'Set cmos variable to "cmos" node's inner text
            cmos = xmlnode.InnerText
            'Replace part of old date data with today's date data
            xmlnode.InnerText = cmos.Substring(0, 72) & newdate.Year.ToString.Substring(0, 2) & cmos.Substring(74, 410)
            'Load the "time_bytes" node
            xmlnode = xmldoc.SelectSingleNode("/preferences/hardware/bios/time_bytes")
            'Add new date data to the new custom date signature
            xmlnode.InnerText = "00000000000000" & time_bytes
        End If
    End Sub

    ''' <summary>
    ''' Always returns to the first selected file, which also resets the multi-file position.
    ''' Before any Browse selection there is nothing to reload.
    ''' </summary>
    Private Sub btnReload_Click(sender As Object, e As RoutedEventArgs) Handles btnReload.Click
        If IsNothing(filenames) Then Exit Sub
        'Reload data of the VMC
        VMIndex = 0
        currentName = filenames.GetValue(VMIndex)
        currentPath = filepaths.GetValue(VMIndex)
        ReadVMC()
    End Sub

    Private Sub frmMain_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        'Set the version and animation resource
        lblVersion.Content = "Version " + My.Application.Info.Version.ToString + " by Welbelio"
        ' The storyboards are fetched here; ReadVMC uses them and runs only after the window
        ' has loaded.
        expand = DirectCast(Me.Resources("expand"), Storyboard)
        collapse = DirectCast(Me.Resources("collapse"), Storyboard)
    End Sub

    Private Sub StartVM()
        Try
            'Try starting the VMC file selected
            Dim process As New Process()
            Dim startinfo As New ProcessStartInfo()
            ' With the default UseShellExecute of .NET Framework, the .vmc file opens through
            ' its registered file association rather than being run directly.
            startinfo.FileName = currentPath
            process.StartInfo = startinfo
            process.Start()
        Catch ex As Exception
            MessageBox.Show("Virtual PC Toolkit has encountered an error. Please provide the following details to the developer:" & vbCrLf & vbCrLf &
                            "Name: ERR005_VMC_START_FAILED_OTHER" & vbCrLf &
                            "Message: " & ex.Message & vbCrLf &
                            "Source: " & ex.StackTrace,
                            "Error", MessageBoxButton.OK, MessageBoxImage.Error)
        End Try

    End Sub

    Private Sub btnStart_Click(sender As Object, e As RoutedEventArgs) Handles btnStart.Click
        StartVM()
    End Sub
End Class
