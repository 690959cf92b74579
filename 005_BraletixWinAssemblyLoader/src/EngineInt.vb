' Opens a form from a dynamically loaded assembly, chosen by an object ID that a stored procedure
' maps to an assembly name, version, status and startup form. OpenObject hands those details to
' AssemblyStore, scans the assembly's types for the form and builds it with the caller's
' arguments. It then copies optional values into matching public properties, logs the open on a
' separate thread and shows the form per OpenMode. The StartAssemblyResolver overloads fill the
' AssemblyResolverInt singleton from mapping files and subscribe its Resolve to
' AppDomain.AssemblyResolve, which only affects loads made after that call.
Imports System.Reflection
Imports Braletix.Common
Imports Braletix.Common.Data


''' <summary>
''' Dialog shows modeless and owned by the parent if given, ModalDialog blocks in ShowDialog, and
''' MDI sets the parent as MdiParent and shows modeless.
''' </summary>
Public Enum OpenMode
  Dialog
  ModalDialog
  MDI
End Enum
Public Class EngineInt
  ''' <summary>
  ''' Set only by the parameterless StartAssemblyResolver; the overloads taking paths leave it
  ''' False.
  ''' </summary>
  Shared gResolverInitialized As Boolean

  Protected Sub New()
    MyBase.New()
  End Sub

  ''' <summary>
  ''' Default startup form, no parent, filter, properties or constructor arguments, modeless Dialog
  ''' mode.
  ''' </summary>
  Public Shared Function OpenObject(ByVal pObjectID As String) As Object
    Return OpenObject(pObjectID, Nothing, Nothing, Nothing, Nothing, OpenMode.Dialog, Nothing, Nothing)
  End Function

  Public Shared Function OpenObject(ByVal pObjectID As String,
      ByVal pParent As Form,
      ByVal pForm As String,
      ByVal pFilterString As String,
      ByVal pOpenProperties As List(Of KeyValuePair(Of String, Object)),
      ByVal pOpenMode As OpenMode,
      Optional ByVal pArgs() As Object = Nothing,
      Optional pImage As Image = Nothing
    ) As Object

    If Not gResolverInitialized AndAlso IsInDesignTime() Then
      StartAssemblyResolver()
    End If

    ' Start of the TimeElapsed log value, covering lookup, load, type scan, construction and
    ' property setup, but not showing.
    Dim time1 As Date = Date.Now
    'Get Requested AssemblyDetails
    Dim lProcedure As New afProcedureCall("sstp_WinClient_GetAssemblyDetails")
    lProcedure.Parameters.Add("ProjectName", pObjectID, SqlDbType.NVarChar, 128)
    lProcedure.Timeout = 3600
    Dim lAssemblyInfoTable As DataTable = afAccessLayer.ExecProcedure(lProcedure).Tables(0)
    ' An unknown ID gives an empty first table; with several rows only the first is used.
    If lAssemblyInfoTable.Rows.Count = 0 Then
      Throw New ArgumentException(String.Format("Object '{0}' or its assembly not found!", pObjectID))
    End If
    Dim lAssemblyInfo As DataRow = lAssemblyInfoTable.Rows(0)
    Dim lAssemblyName As String = lAssemblyInfo("AssemblyName").ToString()
    Dim lStartUpForm As String
    If Not String.IsNullOrEmpty(pForm) Then
      lStartUpForm = pForm
    Else
      lStartUpForm = lAssemblyInfo("StartUpForm").ToString()
    End If
    Dim lMajorVersion As Integer = CInt(lAssemblyInfo("MajorVersion"))
    Dim lMinorVersion As Integer = CInt(lAssemblyInfo("MinorVersion"))
    Dim lAssemblyStatus As AssemblyStatus = AssemblyStatusHelper.GetStatusFromString(lAssemblyInfo("Status").ToString())

    'Get the requested Assembly
    Dim lLoadedAssembly As Assembly = AssemblyStore.GetAssembly(pObjectID, lAssemblyName, lMajorVersion, lMinorVersion, lAssemblyStatus)
    'Get all Assembly Types
    Dim lTypes As Type()
    ' GetTypes fails as a whole if any type's dependency won't load; the rethrow keeps Types and
    ' LoaderExceptions but formats the resource message with the object ID and one loader message
    ' per line.
    Try
      lTypes = lLoadedAssembly.GetTypes()
    Catch ex As ReflectionTypeLoadException
      Dim lFulList As String = String.Empty
      For Each ex2 In ex.LoaderExceptions
        lFulList &= ex2.Message + Environment.NewLine
      Next
      Throw New ReflectionTypeLoadException(
        ex.Types,
        ex.LoaderExceptions,
        String.Format(My.Resources.RequiredLibraryNotFound, pObjectID, lFulList)
        )
    End Try
    'Find the required form
    Dim lType As Type = Nothing
    ' Match is by simple name ignoring case, so 'mainform' matches Orders.MainForm; the first
    ' match wins, and a matching non-Form type throws instead of checking later types.
    For Each lTypeInAssembly As Type In lTypes
      If lTypeInAssembly.Name.Equals(lStartUpForm, StringComparison.InvariantCultureIgnoreCase) Then
        If lTypeInAssembly.IsSubclassOf(GetType(Form)) Then
          lType = lTypeInAssembly
          Exit For
        Else
          Throw New ArgumentException(String.Format("Expected {0} to be a subclass of form", lStartUpForm))
        End If
      End If
    Next

    'Create Form
    If lType Is Nothing Then
      Return Nothing
    End If

    Dim lForm As Form = Nothing
    ' Nothing in pArgs selects the parameterless constructor; constructor errors arrive wrapped,
    ' so the loop shows the innermost message and returns Nothing.
    Try
      lForm = CType(Activator.CreateInstance(lType, pArgs), Form)
    Catch ex As Exception
      While ex.InnerException IsNot Nothing
        ex = ex.InnerException
      End While
      MessageBox.Show(ex.Message)
      Return Nothing
    End Try

    ' The image goes into Tag only with a parent; MdiParent is assigned even when pParent is
    ' Nothing.
    If pOpenMode = OpenMode.MDI Then
      If pParent IsNot Nothing Then
        lForm.Tag = pImage
      End If
      lForm.MdiParent = pParent
    End If
    ' Set only when the form declares a public instance property of that name.
    SetProperty(lForm, lType, "CR3ProjectName", pObjectID)
    SetProperty(lForm, lType, "CR3FormName", lStartUpForm)

    If pOpenProperties IsNot Nothing Then
      SetProperty(lForm, lType, "OpenProperties", pOpenProperties)
    End If
    If Not String.IsNullOrEmpty(pFilterString) Then
      SetProperty(lForm, lType, "FilterString", pFilterString)
    End If

    Dim lLoggingParams As New List(Of KeyValuePair(Of String, Object))
    With lLoggingParams
      .Add(New KeyValuePair(Of String, Object)("ClientType", "Windows"))
      .Add(New KeyValuePair(Of String, Object)("ClientName", "VelrevanCR3"))
      .Add(New KeyValuePair(Of String, Object)("ClientVersion", "3"))
      .Add(New KeyValuePair(Of String, Object)("ClientIP", My.Computer.Name))
      .Add(New KeyValuePair(Of String, Object)("Login", UserSession.User.Username))
      .Add(New KeyValuePair(Of String, Object)("Action", "OpenObject"))
      .Add(New KeyValuePair(Of String, Object)("Module", pObjectID))
      .Add(New KeyValuePair(Of String, Object)("Object", lStartUpForm))
      .Add(New KeyValuePair(Of String, Object)("TimeElapsed", Date.Now.Subtract(time1).TotalSeconds))
    End With

    ' The insert runs off the UI path so it doesn't delay showing; the list travels as the first
    ' element of an object array.
    Dim lLoggingThread As New Threading.Thread(AddressOf LogActivity)
    lLoggingThread.Start(New Object() {lLoggingParams})

    ' ModalDialog returns only after the form is dismissed; Dialog with a parent centers it on
    ' screen; all other cases show it modeless.
    If pOpenMode = OpenMode.ModalDialog Then
      lForm.StartPosition = FormStartPosition.CenterParent
      lForm.ShowDialog()
    ElseIf pOpenMode = OpenMode.Dialog AndAlso pParent IsNot Nothing Then
      lForm.StartPosition = FormStartPosition.CenterScreen
      lForm.Show(pParent)
    Else
      lForm.Show()
    End If

    Return lForm
  End Function

  ''' <summary>
  ''' Missing properties are skipped silently; a property of incompatible type makes SetValue throw.
  ''' </summary>
  Private Shared Sub SetProperty(ByVal pObject As Object, ByVal pType As Type, ByVal pPropertyName As String, ByVal pValue As Object)
    Dim lProperty As Reflection.PropertyInfo = pType.GetProperty(pPropertyName, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Public)
    If lProperty IsNot Nothing Then
      lProperty.SetValue(pObject, pValue, Nothing)
    End If
  End Sub
  ''' <summary>
  ''' Logging errors are swallowed so they never reach the caller.
  ''' </summary>
  Private Shared Sub LogActivity(ByVal Parameters As Object())
    Dim pParams As List(Of KeyValuePair(Of String, Object)) = DirectCast(Parameters(0), List(Of KeyValuePair(Of String, Object)))
    Try
      afAccessLayer.AddData(Nothing, pParams,
       Nothing, "stbv_System_ActivityLog")

    Catch ex As Exception
    End Try

  End Sub
  Public Shared Sub StartAssemblyResolver(ByVal pMappingPath As String)
    Using lFile As IO.FileStream = IO.File.OpenRead(pMappingPath)
      AssemblyResolverInt.Instance.Init(lFile)
    End Using
    AddHandler AppDomain.CurrentDomain.AssemblyResolve, New ResolveEventHandler(AddressOf AssemblyResolverInt.Instance.Resolve)

  End Sub

  ''' <summary>
  ''' Each file is read only if its path is non-empty and exists; Resolve is subscribed either way,
  ''' again on every call.
  ''' </summary>
  Public Shared Sub StartAssemblyResolver(ByVal pMappingPath As String, ByVal pForwardMappingPath As String)
    If Not String.IsNullOrEmpty(pMappingPath) AndAlso IO.File.Exists(pMappingPath) Then
      Using lFile As IO.FileStream = IO.File.OpenRead(pMappingPath)
        AssemblyResolverInt.Instance.Init(lFile)
      End Using
    End If
    If Not String.IsNullOrEmpty(pForwardMappingPath) AndAlso IO.File.Exists(pForwardMappingPath) Then
      Using lFile As IO.FileStream = IO.File.OpenRead(pForwardMappingPath)
        AssemblyResolverInt.Instance.InitForwarding(lFile)
      End Using
    End If
    AddHandler AppDomain.CurrentDomain.AssemblyResolve, New ResolveEventHandler(AddressOf AssemblyResolverInt.Instance.Resolve)

  End Sub


  ''' <summary>
  ''' Subscribes Resolve without any mapping data and sets the flag, so OpenObject does this at most
  ''' once.
  ''' </summary>
  Private Shared Sub StartAssemblyResolver()
    gResolverInitialized = True
    AddHandler AppDomain.CurrentDomain.AssemblyResolve, New ResolveEventHandler(AddressOf AssemblyResolverInt.Instance.Resolve)
  End Sub

  Friend Shared Function IsInDesignTime() As Boolean
    Dim lInDesigntime As Boolean = False
    Return lInDesigntime
  End Function
End Class
