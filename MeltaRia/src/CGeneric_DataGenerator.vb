Option Strict Off
Option Explicit On

Imports GalvoTra

''' <summary>
''' Generates the random test data that the Random* special items hand out: first names by gender,
''' last names and genders.
''' </summary>
<ComClass()> Public Class CGeneric_DataGenerator

#Region "Private Variables"

    Private Shared ReadOnly maryMaleFirstNames() As String = {"James", "John", "Robert", "Michael", "William", "David", "Richard", "Joseph", "Thomas", "Charles", "Christopher", "Daniel", "Matthew", "Anthony", "Mark", "Donald", "Steven", "Paul", "Andrew", "Joshua"}
    Private Shared ReadOnly maryFemaleFirstNames() As String = {"Mary", "Patricia", "Jennifer", "Linda", "Elizabeth", "Barbara", "Susan", "Jessica", "Sarah", "Karen", "Nancy", "Lisa", "Betty", "Margaret", "Sandra", "Ashley", "Kimberly", "Emily", "Donna", "Michelle"}
    Private Shared ReadOnly maryLastNames() As String = {"Smith", "Johnson", "Williams", "Brown", "Jones", "Garcia", "Miller", "Davis", "Rodriguez", "Martinez", "Hernandez", "Lopez", "Gonzalez", "Wilson", "Anderson", "Thomas", "Taylor", "Moore", "Jackson", "Martin", "Lee", "Thompson", "White", "Harris", "Clark"}

    ' One generator for the instance, so calls in quick succession don't repeat the same seed.
    Private ReadOnly mobjRandom As New System.Random()
    Private mstrLastFirstName As String = String.Empty

#End Region

#Region "Public Methods"

    ''' <summary>
    ''' Returns a first name of the given gender; the "all" members pick from both lists. With
    ''' blnNotSameAsLast the name returned by the previous call is not returned again.
    ''' </summary>
    Public Function GetRandomFirstName(ByVal venmGender As genmRandomNameGender, Optional ByVal blnNotSameAsLast As Boolean = False) As String
        Dim lstNames As New List(Of String)

        Select Case venmGender
            Case genmRandomNameGender.MaleOnly, genmRandomNameGender.genmGender_Male
                lstNames.AddRange(maryMaleFirstNames)
            Case genmRandomNameGender.FemaleOnly, genmRandomNameGender.genmGender_Female
                lstNames.AddRange(maryFemaleFirstNames)
            Case Else
                lstNames.AddRange(maryMaleFirstNames)
                lstNames.AddRange(maryFemaleFirstNames)
        End Select

        If blnNotSameAsLast Then lstNames.Remove(mstrLastFirstName)

        mstrLastFirstName = lstNames(mobjRandom.Next(lstNames.Count))
        Return mstrLastFirstName
    End Function

    ''' <summary>
    ''' Returns "Male" or "Female", or "M" or "F" with blnAbbrev.
    ''' </summary>
    Public Function GetRandomGender(ByVal blnAbbrev As Boolean) As String
        Dim strGender As String = If(mobjRandom.Next(2) = 0, "Male", "Female")
        If blnAbbrev Then strGender = Left(strGender, 1)
        Return strGender
    End Function

    Public Function GetRandomLastName() As String
        Return maryLastNames(mobjRandom.Next(maryLastNames.Length))
    End Function

#End Region

End Class
