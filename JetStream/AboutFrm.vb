' About box that fills its labels from assembly metadata when it loads and closes on OK. Clicking
' the logo or the company label builds a JetStream_Lib.Sensor with a fixed Type value and shows it
' in a new SensorFrm stored in GlobalData.sensorform. Each logo click also flips auburnmode,
' recolouring the main form and swapping the description text, with temptext carrying the original
' text from one click to the next. Two helper functions build random hex strings with different
' prefixes.
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports System.Runtime.CompilerServices

Public NotInheritable Class AboutFrm
    ''' <summary>
    ''' Starts False and flips on every logo click, so odd-numbered clicks enter the mode and
    ''' even-numbered clicks leave it.
    ''' </summary>
    Private auburnmode As Boolean = False
    ''' <summary>
    ''' Written only when entering the mode and read back when leaving it.
    ''' </summary>
    Private temptext As String
    Private Sub AboutFrm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Set the title of the form.
        Dim ApplicationTitle As String
        ' An empty Title falls back to the assembly name without its extension.
        If My.Application.Info.Title <> "" Then
            ApplicationTitle = My.Application.Info.Title
        Else
            ApplicationTitle = System.IO.Path.GetFileNameWithoutExtension(My.Application.Info.AssemblyName)
        End If
        Me.Text = String.Format("About {0}", ApplicationTitle)
        ' Initialize all of the text displayed on the About Box.
        Me.LabelProductName.Text = My.Application.Info.ProductName
        Me.LabelVersion.Text = String.Format("Version {0}", My.Application.Info.Version.ToString)
        ' The year comes from the clock at load time, not from the metadata.
        Me.LabelCopyright.Text = My.Application.Info.Copyright & " " & System.DateTime.Now.Year
        Me.LabelCompanyName.Text = My.Application.Info.CompanyName
        Me.TextBoxDescription.Text = My.Application.Info.Description
    End Sub

    Private Sub OKButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OKButton.Click
        Me.Close()
    End Sub

    Private Sub LogoPictureBox_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LogoPictureBox.Click
        Dim curInst As New JetStream_Lib.Sensor

        '' Set up new instance of SensorFrm
        curInst = New JetStream_Lib.Sensor
        curInst.Type = 62
        ' Replaces the shared GlobalData.sensorform reference each time, so only the newest form
        ' is reachable through it.
        GlobalData.sensorform = New SensorFrm With {.dev = curInst}
        GlobalData.sensorform.Show()
        If Not auburnmode Then
            auburnmode = True
            Call Sound.PlayWaveResource("wareagle.wav")
            GlobalData.mainForm.BackColor = Color.Navy
            GlobalData.mainForm.ForeColor = Color.Orange
            TextBoxDescription.ForeColor = Color.Navy
            ' The original text must be saved before the next line overwrites it, or leaving the
            ' mode would restore the message.
            temptext = TextBoxDescription.Text
            TextBoxDescription.Text = "WAR EAGLE! To get out of Auburn mode click the logo to the left again or close the program."
        Else
            auburnmode = False
            Sound.PlayWaveSystem("SystemExclamation")
            ' The main form's colours are restored by copying GlobalData.aboutForm's current
            ' colours, not values saved earlier.
            GlobalData.mainForm.BackColor = GlobalData.aboutForm.BackColor
            GlobalData.mainForm.ForeColor = GlobalData.aboutForm.ForeColor
            TextBoxDescription.Text = temptext
            TextBoxDescription.ForeColor = Color.Black
        End If
        
    End Sub

    Private Sub TableLayoutPanel_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles TableLayoutPanel.Paint

    End Sub

    Private Function getpanidhex()
        Dim id As String
        Dim numint As Integer

        Randomize()

        ' Rnd with a positive argument returns the next number in [0,1), and CInt rounds the
        ' scaled value into 0..&H3FFE; for example, 0.5 gives 8191, which Hex turns into "1FFF".
        numint = CInt(Rnd(Date.Now.Ticks) * &H3FFE)
        id = Hex(numint)
        getpanidhex = "&H" & id
        id = "0x" & id

        If (numint > &H3FFF) Then
            id = CStr(getpanidhex())
            getpanidhex = id
        End If

        ' Returns the "0x" form, such as "0x1FFF".
        getpanidhex = id
    End Function

    Private Function getpanidint()
        Dim id2 As String
        Dim id As String
        Dim numint As Integer

        Randomize()

        numint = CInt(Rnd(Date.Now.Ticks) * &H3FFE)
        id = Hex(numint)
        id2 = "&H" & id
        id = "0x" & id

        If (numint > &H3FFF) Then
            id2 = CStr(getpanidint())
            getpanidint = id2
        End If

        ' Returns the "&H" form, such as "&H1FFF".
        getpanidint = id2
    End Function

    Private Sub LabelCompanyName_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LabelCompanyName.Click
        Dim curInst As New JetStream_Lib.Sensor

        '' Set up new instance of SensorFrm
        curInst = New JetStream_Lib.Sensor
        ' This is the same setup as the logo click, with Type set to 63 instead of 62.
        curInst.Type = 63
        GlobalData.sensorform = New SensorFrm With {.dev = curInst}
        GlobalData.sensorform.Show()

    End Sub


End Class
