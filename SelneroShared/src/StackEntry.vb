' Declares StackEntry as a public class with no members or behavior.
Imports System.Resources
Imports System.Security.Cryptography
Imports Microsoft.Win32

Public Class StackEntry : End Class
