' Declares a callback delegate taking a string identifier and a close flag.
Option Strict On
Option Explicit On
Friend Delegate Sub Reload(ByVal shortid As String, ByVal close As Boolean)
