''' <summary>
''' Common constants for all modules that depends on vb6
''' </summary>
''' <remarks></remarks>
Imports System.Diagnostics.CodeAnalysis

''' <summary>
''' With no access modifier the module is Friend, so these members are visible only inside this
''' assembly.
''' </summary>
<ExcludeFromCodeCoverage()>
Module Constant
    ' for setting MDI toolbar titles
    Public Const AppTitle = "LockView"
    ''' <summary>
    ''' Const values are fixed when the code is built. Code guarded by these flags cannot be
    ''' switched at run time.
    ''' </summary>
    Public Const IsAlpha = False

    ''' <summary>
    ''' Minimum version for the database
    ''' </summary>
    ''' <remarks></remarks>
    Public Const MinDbLevel As Short = 566

    ''' <summary>
    ''' Minimum version for scripts
    ''' </summary>
    Public Const MinScriptLevel As Short = 553

    ''' <summary>
    ''' Crypt libraries used. Can be False to disable (slow!)
    ''' </summary>
    Public Const CrypKey = True

    ''' <summary>
    ''' True to have NO trial (warning: they need CASPER!)
    ''' </summary>
    ''' In 3.0, False.  Before, True
    Public Const CrypNoTrial = False

    ''' <summary>
    ''' True to enable EFI mode
    ''' </summary>
    Public Const EfiMode = False

    '''<summary>
    ''' Filename of the MS Access database used to create new database
    '''</summary>
    Public Const AccessDbTemplate = "LockView5.tpl"

    '''<summary>
    ''' Prefix of the ODBC connection for MS Access databases. This is a system DSN, so DO NOT TOUCH!
    '''</summary>
    Public Const DsnPrefix = "LockView5-"

    ' If NarcIdEnabled is set to true, the Narc ID header fields will be displayed
    ' at the front of a new sign in new log entry, and editable logentry.
    ' The header when clicked pops up shows a Narc Id search list box.
    Public NarcIdEnabled As Boolean

    'This will disable the use of Live Server.
    Public LsDisabled As Boolean

    'This will prevent Live Server from auto-connecting on startup.
    Public LsNoConnect As Boolean

    ''' <summary>
    ''' Public module fields are shared across the whole process and read False until something sets
    ''' them.
    ''' </summary>
    Public StartUpgrade As Boolean

    ''' <summary>
    ''' Like the fields above, this is module-level shared state that starts False.
    ''' </summary>
    Public BcpOnly As Boolean


End Module
