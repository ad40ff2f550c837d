' Stand-in for Sage 50 Accounts SDO (SDOEngine, WorkSpaces, Companies, Company): company selection and listing over plain company folders.
Imports System.IO
Imports StandIn.SageDataObject240

Namespace SageDataObject240

    ''' <summary>The SDO engine: holds the workspaces and finds company folders.</summary>
    Public Class SDOEngine

        Private ReadOnly m_oWorkspaces As New WorkSpaces

        Public Sub New()
        End Sub

        Public ReadOnly Property Workspaces As WorkSpaces
            Get
                Return m_oWorkspaces
            End Get
        End Property

        ''' <summary>
        ''' No dialog can be shown here: returns the folder itself when it holds a company, else the
        ''' only company folder directly under it, else "" (as for a cancelled dialog).
        ''' </summary>
        Public Function SelectCompany(strFolder As String) As String
            Dim lstFolders As List(Of String) = CompanyStore.FindCompanies(strFolder)
            If lstFolders.Count = 1 Then Return lstFolders(0)
            Return ""
        End Function

        ''' <summary>The companies in (the folder itself) or directly under the folder.</summary>
        Public Function GetCompanies(strPath As String) As Companies
            Dim lstCompanies As New List(Of Company)
            For Each strFolder As String In CompanyStore.FindCompanies(strPath)
                lstCompanies.Add(New Company(CompanyStore.Text(CompanyStore.Load(strFolder), "Name"), strFolder))
            Next
            Return New Companies(lstCompanies)
        End Function

    End Class

    ''' <summary>The engine's workspace list.</summary>
    Public Class WorkSpaces

        Private ReadOnly m_lstWorkspaces As New List(Of WorkSpace)

        Friend Sub New()
        End Sub

        Public Function Add(strName As String) As WorkSpace
            Dim oWS As New WorkSpace(strName)
            m_lstWorkspaces.Add(oWS)
            Return oWS
        End Function

    End Class

    ''' <summary>A list of companies walked with MoveFirst/MoveNext; Nothing past the end.</summary>
    Public Class Companies

        Private ReadOnly m_lstCompanies As List(Of Company)
        Private m_intIndex As Integer = -1

        Friend Sub New(lstCompanies As List(Of Company))
            m_lstCompanies = lstCompanies
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return m_lstCompanies.Count
            End Get
        End Property

        Public Function MoveFirst() As Company
            m_intIndex = 0
            Return Current()
        End Function

        Public Function MoveNext() As Company
            If m_intIndex < m_lstCompanies.Count Then m_intIndex += 1
            Return Current()
        End Function

        Private Function Current() As Company
            If m_intIndex >= 0 AndAlso m_intIndex < m_lstCompanies.Count Then Return m_lstCompanies(m_intIndex)
            Return Nothing
        End Function

    End Class

    ''' <summary>One company: its name (from accounts.json) and its folder.</summary>
    Public Class Company

        Private ReadOnly m_strName As String
        Private ReadOnly m_strPath As String

        Friend Sub New(strName As String, strPath As String)
            m_strName = strName
            m_strPath = strPath
        End Sub

        Public ReadOnly Property Name As String
            Get
                Return m_strName
            End Get
        End Property

        Public ReadOnly Property Path As String
            Get
                Return m_strPath
            End Get
        End Property

    End Class

End Namespace
