' Holds the CRM permission entries. Value 0 is the module entry, and 1 to 8 cover activity
' creation for customers and prospects, activity lists, kanban, tasks, the activity report and
' activity deletion.
Imports System.ComponentModel

Namespace Yetki
Public Enum Crm
    <Description("CRM Yönetimi")>
    CRMYonetimi = 0
    <Description("Yeni Müşteri Aktivitesi")>
    YeniMusteriAktivitesi = 1
    <Description("Yeni Müşteri Adayı Aktivitesi")>
    YeniMusteriAdayiAktivitesi = 2
    <Description("Aktivitelerim")>
    Aktivitelerim = 3
    ''' <summary>
    ''' The labels for 4 and 7 have no space between their words, unlike the others.
    ''' </summary>
    <Description("AktiviteKanban")>
    AktiviteKanban = 4
    <Description("Yeni Görev")>
    YeniGorev = 5
    <Description("Görevlerim")>
    Gorevlerim = 6
    <Description("AktiviteRaporu")>
    AktiviteRaporu = 7
    <Description("Aktivite Sil")>
    AktiviteSil = 8
End Enum
End Namespace
