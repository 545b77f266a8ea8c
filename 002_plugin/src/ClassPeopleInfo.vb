' Plain record of one person, with one-slot integer arrays for contact numbers, three-slot arrays
' for dates, and a one-slot array of related people.
Imports System

''' <summary>
''' 用于记录人员信息类
''' </summary>
Public Class ClassPeopleInfo
    Public ID As Integer
    Public classID As Integer
    Public IsMan As Boolean
    Public Name As String
    Public CallName As String
    Public Relationship As String
    Public QQ(0) As Integer
    Public Telephone(0) As Integer '电话
    Public Birthday(2) As Integer
    Public Birthday_Now_G(2) As Integer
    Public Birthday_Now_N(2) As Integer
    Public OldYear As Integer
    Public Describe As String
    Public OtherPeople(0) As PeopleInfo

End Class
