' Contract for controls that attach to and detach from a CDatabase.
Imports ZalreNo.Application.Databases.Yugioh

Public Interface IDataBound

    Sub Bind(ByVal dbs As CDatabase)
    ReadOnly Property CanUnbind() As Boolean
    Sub Unbind()

End Interface
