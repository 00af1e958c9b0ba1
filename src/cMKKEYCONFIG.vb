''' <summary>
''' Holds one set of key bindings read from a text file. read_co opens the file at path_of_config
''' joined with name_of_config, fills the public fields, then closes it.
''' </summary>
Public Class cMKKEYCONFIG
    Public name_of_config As String
    Public path_of_config As String
    Private my_dummy_co As String
    Public forward_co As String
    Public backward_co As String
    Public moveleft_co As String
    Public moveright_co As String
    Public lokup_co As String
    Public lokdown_co As String
    Public jump_co As String
    Public duck_co As String
    Public firstfire_co As String
    Public seconfire_co As String
    Public use_co As String

    Sub read_co()

        ' The two strings are joined with nothing between them, so path_of_config must already end
        ' with a path separator. File number 1 is fixed.
        FileOpen(1, path_of_config & name_of_config, OpenMode.Input, OpenAccess.Default, OpenShare.Default)

        ' Fields alternate label and value, and each label lands in my_dummy_co and is dropped.
        ' The file therefore needs 22 fields, with values in this order, which differs from the
        ' declaration order.
        Input(1, my_dummy_co)
        Input(1, forward_co)
        Input(1, my_dummy_co)
        Input(1, backward_co)
        Input(1, my_dummy_co)
        Input(1, moveleft_co)
        Input(1, my_dummy_co)
        Input(1, moveright_co)
        Input(1, my_dummy_co)
        Input(1, duck_co)
        Input(1, my_dummy_co)
        Input(1, jump_co)
        Input(1, my_dummy_co)
        Input(1, firstfire_co)
        Input(1, my_dummy_co)
        Input(1, seconfire_co)
        Input(1, my_dummy_co)
        Input(1, lokup_co)
        Input(1, my_dummy_co)
        Input(1, lokdown_co)
        Input(1, my_dummy_co)
        Input(1, use_co)

        FileClose(1)
        my_dummy_co = ""

    End Sub


End Class
