Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook
Namespace eBook.BusinessLayer.InternalBooks
Partial Public Class CLS_ScheduleAppointment

    ''' <summary>
    ''' The version text this book reports through IInternalBook.
    ''' </summary>
    Public ReadOnly Property Version As String Implements IInternalBook.Version
        Get
            ' The text is a fixed literal, and nothing in the class computes or reads it, so
            ' editing this string is the only way to change what the book reports as its version.
            Return "v1.04"
        End Get
    End Property

    ''' <summary>
    ''' Always True, taken from the m_FixedTableName constant.
    ''' </summary>
    Public ReadOnly Property FixedHeaderTable As Boolean Implements IInternalBook.FixedHeaderTable
        Get
            ' m_FixedTableName is a Const declared in the business-layer part of this partial
            ' class, so the getter is bound to that value when the class is compiled and can't
            ' differ between instances.
            Return m_FixedTableName
        End Get
    End Property

    ''' <summary>
    ''' Returns the complete field list or throws, and never returns a partial collection. Fields
    ''' are added in display order. Each sits at X 5 and 20 units below the previous one, from Y 5
    ''' down to Y 905.
    ''' </summary>
    Public Function GetTemplateFieldStruct() As CLS_Template_Field_Collection

        ' Declared outside the Try so that the Return at the end can read it once the block has
        ' completed.
        Dim _Result As CLS_Template_Field_Collection = Nothing
        Try
            ' Every call builds a brand-new collection and new field objects. A caller that edits
            ' the returned fields doesn't affect the result of a later call.
            Dim coll As New CLS_Template_Field_Collection
            ' A new CLS_Template_Fields is created before every field, so each entry added to the
            ' collection is its own object and later settings do not change earlier entries.
            Dim fld As New CLS_Template_Fields
            'Agrega Cada campo a la colección
            With fld
                ' TabIndex rises by 4 per field from 0 up to 132 at CampoAyuda. After that it goes
                ' 134, 136, 140, and the fields from ModifiedBy on set no TabIndex.
                .Coord_X = 5
                ' Coord_Y values are typed by hand rather than derived from the field's position.
                ' Inserting a field means shifting every later Y by 20 to keep the spacing, for
                ' example a new field after Id at 25 pushes ActivityTypeName to 45.
                .Coord_Y = 5
                .Description = "Identificador único"
                .FieldName = "Id"
                ' The field name matches the Id property that Save and SaveAppointment test.
                ' There, 0 selects an insert and any other value an update.
                .FieldType = TEMPLATE_FIELD_TYPE.INTEGER
                ' isMandatory is True for every field except ClientLastName, Country, CampoAyuda,
                ' Visible, Confirmed, Notify, ScheduleConfigCode, IdMessageRef, AsuntoCod and
                ' IdTarea.
                .isMandatory = True
                ' Id is the only field that never assigns Length, so it keeps the
                ' CLS_Template_Fields default. The other integer fields set 0 explicitly.
                .Letter = ""
                .Read_Only = True
                ' Every field uses SectionType "E".
                .SectionType = "E"c
                ' TabIndex values are also hand-typed. Reordering fields means renumbering them so
                ' the step-4 sequence stays ascending.
                .TabIndex = 0
            End With
            coll.Add(fld)

            fld = New CLS_Template_Fields
            With fld
                .Coord_X = 5
                .Coord_Y = 25
                .Description = "ActivityTypeName"
                ' ActivityTypeName is the property that validate rejects when empty and that
                ' SendActivityByEmail prints on the "Actividad:" line.
                .FieldName = "ActivityTypeName"
                .FieldType = TEMPLATE_FIELD_TYPE.STRING
                .isMandatory = True
                ' Text fields use Length 1000, and integer and date fields use 0. The exceptions
                ' are CampoAyuda at 50, IdUserc and Notify at 1, and ScheduleConfigCode and
                ' AsuntoCod at 200.
                .Length = 1000
                .Letter = ""
                .Read_Only = True
                .SectionType = "E"c
                .TabIndex = 4
            End With
            coll.Add(fld)

            fld = New CLS_Template_Fields
            With fld
                .Coord_X = 5
                .Coord_Y = 45
                .Description = "Asignado a"
                ' AssignedUser is the property validate requires to be non-empty. Save also
                ' compares it with the stored record, and a change there writes a cancelled
                ' history row.
                .FieldName = "AssignedUser"
                .FieldType = TEMPLATE_FIELD_TYPE.STRING
                .isMandatory = True
                .Length = 1000
                .Letter = ""
                .Read_Only = True
                .SectionType = "E"c
                .TabIndex = 8
            End With
            coll.Add(fld)

            fld = New CLS_Template_Fields
            With fld
                .Coord_X = 5
                .Coord_Y = 65
                .Description = "WorkGroup"
                .FieldName = "WorkGroup"
                .FieldType = TEMPLATE_FIELD_TYPE.STRING
                .isMandatory = True
                .Length = 1000
                .Letter = ""
                .Read_Only = True
                .SectionType = "E"c
                .TabIndex = 12
            End With
            coll.Add(fld)

            fld = New CLS_Template_Fields
            With fld
                .Coord_X = 5
                .Coord_Y = 85
                .Description = "Inicio del evento"
                .FieldName = "StartDate"
                ' StartDate is the value Save compares by calendar day and NotifyActivity uses as
                ' the start of its 30-minute message window. Its time part therefore matters to
                ' the message but not to the reschedule test.
                .FieldType = TEMPLATE_FIELD_TYPE.DATE
                .isMandatory = True
                .Length = 0
                .Letter = ""
                .Read_Only = True
                .SectionType = "E"c
                .TabIndex = 16
            End With
            coll.Add(fld)

            fld = New CLS_Template_Fields
            With fld
                .Coord_X = 5
                .Coord_Y = 105
                .Description = "TypeResource"
                .FieldName = "TypeResource"
                .FieldType = TEMPLATE_FIELD_TYPE.STRING
                .isMandatory = True
                .Length = 1000
                .Letter = ""
                .Read_Only = True
                .SectionType = "E"c
                .TabIndex = 20
            End With
            coll.Add(fld)

            fld = New CLS_Template_Fields
            With fld
                .Coord_X = 5
                .Coord_Y = 125
                .Description = "Año"
                ' Yyear, Yweek and Ymonth are three separate integer fields, each with its own
                ' upper-case Letter (Y, W, M).
                .FieldName = "Yyear"
                .FieldType = TEMPLATE_FIELD_TYPE.INTEGER
                .isMandatory = True
                .Length = 0
                ' Letter codes are single characters. They are all distinct only when case counts,
                ' since E and e, and A and a, are separate codes. Any lookup by Letter must
                ' therefore be case-sensitive. Fields with an empty Letter have no code.
                .Letter = "Y"
                .Read_Only = True
                .SectionType = "E"c
                .TabIndex = 24
            End With
            coll.Add(fld)

            fld = New CLS_Template_Fields
            With fld
                .Coord_X = 5
                .Coord_Y = 145
                .Description = "Semana"
                .FieldName = "Yweek"
                .FieldType = TEMPLATE_FIELD_TYPE.INTEGER
                .isMandatory = True
                .Length = 0
                .Letter = "W"
                .Read_Only = True
                .SectionType = "E"c
                .TabIndex = 28
            End With
            coll.Add(fld)

            fld = New CLS_Template_Fields
            With fld
                .Coord_X = 5
                .Coord_Y = 165
                .Description = "Ymonth"
                .FieldName = "Ymonth"
                .FieldType = TEMPLATE_FIELD_TYPE.INTEGER
                .isMandatory = True
                .Length = 0
                .Letter = "M"
                .Read_Only = True
                .SectionType = "E"c
                .TabIndex = 32
            End With
            coll.Add(fld)

            fld = New CLS_Template_Fields
            With fld
                .Coord_X = 5
                .Coord_Y = 185
                .Description = "Resource"
                ' Description and FieldName differ here, so anything locating this field must use
                ' FieldName (Comments) and not the label.
                .FieldName = "Comments"
                .FieldType = TEMPLATE_FIELD_TYPE.STRING
                .isMandatory = True
                .Length = 1000
                .Letter = ""
                .Read_Only = True
                .SectionType = "E"c
                .TabIndex = 36
            End With
            coll.Add(fld)

            fld = New CLS_Template_Fields
            With fld
                .Coord_X = 5
                .Coord_Y = 205
                .Description = "TypeUse"
                .FieldName = "TypeUse"
                .FieldType = TEMPLATE_FIELD_TYPE.INTEGER
                .isMandatory = True
                .Length = 0
                .Letter = "T"
                .Read_Only = True
                .SectionType = "E"c
                .TabIndex = 40
            End With
            coll.Add(fld)

            fld = New CLS_Template_Fields
            With fld
                .Coord_X = 5
                .Coord_Y = 225
                .Description = "DayOfTheWeek"
                .FieldName = "DayOfTheWeek"
                .FieldType = TEMPLATE_FIELD_TYPE.INTEGER
                .isMandatory = True
                .Length = 0
                ' Lower-case d has no upper-case partner in this list. It is still
                ' single-character and follows the same case-sensitive scheme as the rest.
                .Letter = "d"
                .Read_Only = True
                .SectionType = "E"c
                .TabIndex = 44
            End With
            coll.Add(fld)

            fld = New CLS_Template_Fields
            With fld
                .Coord_X = 5
                .Coord_Y = 245
                .Description = "UpdateTo"
                .FieldName = "UpdateTo"
                .FieldType = TEMPLATE_FIELD_TYPE.INTEGER
                .isMandatory = True
                .Length = 0
                ' This lower-case e sits beside the upper-case E given to DecisionMakers further
                ' down.
                .Letter = "e"
                .Read_Only = True
                .SectionType = "E"c
                .TabIndex = 48
            End With
            coll.Add(fld)

            fld = New CLS_Template_Fields
            With fld
                .Coord_X = 5
                .Coord_Y = 265
                .Description = "LateDays"
                .FieldName = "LateDays"
                .FieldType = TEMPLATE_FIELD_TYPE.INTEGER
                .isMandatory = True
                .Length = 0
                .Letter = "Q"
                .Read_Only = True
                .SectionType = "E"c
                .TabIndex = 52
            End With
            coll.Add(fld)

            fld = New CLS_Template_Fields
            With fld
                .Coord_X = 5
                .Coord_Y = 285
                .Description = "TypeTime"
                .FieldName = "TypeTime"
                .FieldType = TEMPLATE_FIELD_TYPE.INTEGER
                .isMandatory = True
                .Length = 0
                .Letter = "J"
                .Read_Only = True
                .SectionType = "E"c
                .TabIndex = 56
            End With
            coll.Add(fld)

            fld = New CLS_Template_Fields
            With fld
                .Coord_X = 5
                .Coord_Y = 305
                .Description = "AcceptedBy"
                .FieldName = "AcceptedBy"
                .FieldType = TEMPLATE_FIELD_TYPE.INTEGER
                .isMandatory = True
                .Length = 0
                ' Lower-case a here and upper-case A on ClientLastName are two different codes.
                .Letter = "a"
                .Read_Only = True
                .SectionType = "E"c
                .TabIndex = 60
            End With
            coll.Add(fld)

            fld = New CLS_Template_Fields
            With fld
                .Coord_X = 5
                .Coord_Y = 325
                .Description = "ProjectType"
                .FieldName = "ProjectType"
                .FieldType = TEMPLATE_FIELD_TYPE.INTEGER
                .isMandatory = True
                .Length = 0
                .Letter = "r"
                .Read_Only = True
                .SectionType = "E"c
                .TabIndex = 64
            End With
            coll.Add(fld)

            fld = New CLS_Template_Fields
            With fld
                .Coord_X = 5
                .Coord_Y = 345
                .Description = "LastUpdate"
                .FieldName = "LastUpdate"
                .FieldType = TEMPLATE_FIELD_TYPE.DATE
                .isMandatory = True
                .Length = 0
                .Letter = ""
                .Read_Only = True
                .SectionType = "E"c
                .TabIndex = 68
            End With
            coll.Add(fld)

            fld = New CLS_Template_Fields
            With fld
                .Coord_X = 5
                .Coord_Y = 365
                .Description = "Hora de última actualización"
                .FieldName = "HourLastUpdate"
                ' An hour-of-day value still uses the DATE type here, as CreationHour does below,
                ' and its Length stays 0 like every other DATE field.
                .FieldType = TEMPLATE_FIELD_TYPE.DATE
                .isMandatory = True
                .Length = 0
                .Letter = ""
                .Read_Only = True
                .SectionType = "E"c
                .TabIndex = 72
            End With
            coll.Add(fld)

            fld = New CLS_Template_Fields
            With fld
                .Coord_X = 5
                .Coord_Y = 385
                .Description = "Usuario última actualización"
                .FieldName = "LastUserUpdate"
                .FieldType = TEMPLATE_FIELD_TYPE.DATE
                .isMandatory = True
                .Length = 0
                .Letter = ""
                .Read_Only = True
                .SectionType = "E"c
                .TabIndex = 76
            End With
            coll.Add(fld)

            fld = New CLS_Template_Fields
            With fld
                .Coord_X = 5
                .Coord_Y = 405
                .Description = "Fecha de creación"
                .FieldName = "CreationDate"
                .FieldType = TEMPLATE_FIELD_TYPE.DATE
                .isMandatory = True
                .Length = 0
                .Letter = ""
                .Read_Only = True
                .SectionType = "E"c
                .TabIndex = 80
            End With
            coll.Add(fld)

            fld = New CLS_Template_Fields
            With fld
                .Coord_X = 5
                .Coord_Y = 425
                .Description = "Hora de Creación"
                ' CreationHour has the same name as the message property NotifyActivity fills with
                ' the start time as short text. This template field is typed DATE.
                .FieldName = "CreationHour"
                .FieldType = TEMPLATE_FIELD_TYPE.DATE
                .isMandatory = True
                .Length = 0
                .Letter = ""
                .Read_Only = True
                .SectionType = "E"c
                .TabIndex = 84
            End With
            coll.Add(fld)

            fld = New CLS_Template_Fields
            With fld
                .Coord_X = 5
                .Coord_Y = 445
                .Description = "CreatedBy"
                .FieldName = "CreatedBy"
                .FieldType = TEMPLATE_FIELD_TYPE.STRING
                .isMandatory = True
                .Length = 1000
                .Letter = ""
                .Read_Only = True
                .SectionType = "E"c
                .TabIndex = 88
            End With
            coll.Add(fld)

            fld = New CLS_Template_Fields
            With fld
                .Coord_X = 5
                .Coord_Y = 465
                .Description = "Help1"
                ' Help1 is the text SendActivityByEmail prints on the "Cliente:" line, which
                ' appears only when HelpId1 is positive. HelpId1 itself is one of the integer
                ' names passed to AddFields at the end.
                .FieldName = "Help1"
                .FieldType = TEMPLATE_FIELD_TYPE.STRING
                .isMandatory = True
                .Length = 1000
                .Letter = ""
                .Read_Only = True
                .SectionType = "E"c
                .TabIndex = 92
            End With
            coll.Add(fld)

            fld = New CLS_Template_Fields
            With fld
                .Coord_X = 5
                .Coord_Y = 485
                .Description = "ActivityMotive"
                .FieldName = "ActivityMotive"
                .FieldType = TEMPLATE_FIELD_TYPE.STRING
                .isMandatory = True
                .Length = 1000
                .Letter = ""
                .Read_Only = True
                .SectionType = "E"c
                .TabIndex = 96
            End With
            coll.Add(fld)

            fld = New CLS_Template_Fields
            With fld
                .Coord_X = 5
                .Coord_Y = 505
                .Description = "ActivityType"
                .FieldName = "ActivityType"
                .FieldType = TEMPLATE_FIELD_TYPE.STRING
                .isMandatory = True
                .Length = 1000
                .Letter = ""
                .Read_Only = True
                .SectionType = "E"c
                .TabIndex = 100
            End With
            coll.Add(fld)

            fld = New CLS_Template_Fields
            With fld
                .Coord_X = 5
                .Coord_Y = 525
                .Description = "Billing"
                .FieldName = "Billing"
                .FieldType = TEMPLATE_FIELD_TYPE.INTEGER
                .isMandatory = True
                .Length = 0
                ' Billing, Calibrate and Resolve are integer fields with Letters B, Z and
                ' lower-case x. No other field reuses these codes in either case.
                .Letter = "B"
                .Read_Only = True
                .SectionType = "E"c
                .TabIndex = 104
            End With
            coll.Add(fld)

            fld = New CLS_Template_Fields
            With fld
                .Coord_X = 5
                .Coord_Y = 545
                .Description = "Calibrate"
                .FieldName = "Calibrate"
                .FieldType = TEMPLATE_FIELD_TYPE.INTEGER
                .isMandatory = True
                .Length = 0
                .Letter = "Z"
                .Read_Only = True
                .SectionType = "E"c
                .TabIndex = 108
            End With
            coll.Add(fld)

            fld = New CLS_Template_Fields
            With fld
                .Coord_X = 5
                .Coord_Y = 565
                .Description = "Resolve"
                .FieldName = "Resolve"
                .FieldType = TEMPLATE_FIELD_TYPE.INTEGER
                .isMandatory = True
                .Length = 0
                .Letter = "x"
                .Read_Only = True
                .SectionType = "E"c
                .TabIndex = 112
            End With
            coll.Add(fld)

            fld = New CLS_Template_Fields
            With fld
                .Coord_X = 5
                .Coord_Y = 585
                .Description = "ActivityDescrip"
                .FieldName = "ActivityDescrip"
                .FieldType = TEMPLATE_FIELD_TYPE.STRING
                .isMandatory = True
                .Length = 1000
                .Letter = ""
                .Read_Only = True
                .SectionType = "E"c
                .TabIndex = 116
            End With
            coll.Add(fld)

            fld = New CLS_Template_Fields
            With fld
                .Coord_X = 5
                .Coord_Y = 605
                .Description = "DecisionMakers"
                .FieldName = "DecisionMakers"
                .FieldType = TEMPLATE_FIELD_TYPE.INTEGER
                .isMandatory = True
                .Length = 0
                .Letter = "E"
                .Read_Only = True
                .SectionType = "E"c
                .TabIndex = 120
            End With
            coll.Add(fld)

            fld = New CLS_Template_Fields
            With fld
                .Coord_X = 5
                .Coord_Y = 625
                .Description = "Aliado"
                ' The label and FieldName also differ here. This field and Country are the first
                ' fields that are not mandatory.
                .FieldName = "ClientLastName"
                ' ClientLastName is typed INTEGER even though its name suggests text. Code that
                ' fills this field should follow FieldType, not the name.
                .FieldType = TEMPLATE_FIELD_TYPE.INTEGER
                .isMandatory = False
                .Length = 0
                .Letter = "A"
                .Read_Only = True
                .SectionType = "E"c
                .TabIndex = 124
            End With
            coll.Add(fld)

            fld = New CLS_Template_Fields
            With fld
                .Coord_X = 5
                .Coord_Y = 645
                .Description = "Pais"
                .FieldName = "Country"
                .FieldType = TEMPLATE_FIELD_TYPE.INTEGER
                ' Country is the second of the two optional fields in the step-4 block. The
                ' remaining optional ones all come after CampoAyuda.
                .isMandatory = False
                .Length = 0
                .Letter = "P"
                .Read_Only = True
                .SectionType = "E"c
                .TabIndex = 128
            End With
            coll.Add(fld)

            fld = New CLS_Template_Fields
            With fld
                .Coord_X = 5
                .Coord_Y = 665
                ' The only field given a DefaultValue.
                .DefaultValue = "NADA"
                .Description = "Campo Ayuda 2"
                .FieldName = "CampoAyuda"
                .FieldType = TEMPLATE_FIELD_TYPE.STRING
                .isMandatory = False
                .Length = 50
                .Letter = ""
                .Read_Only = True
                .SectionType = "E"c
                ' 132 is the last value in the step-4 run, so any field inserted before this point
                ' shifts the run past 132 and collides with the step-2 values that follow.
                .TabIndex = 132
            End With
            coll.Add(fld)

            fld = New CLS_Template_Fields
            With fld
                .Coord_X = 5
                .Coord_Y = 685
                .Description = "Status"
                .FieldName = "Status"
                ' Status is stored as text of length 1000, separate from the numeric StatusId that
                ' Save and validate read.
                .FieldType = TEMPLATE_FIELD_TYPE.STRING
                .isMandatory = True
                .Length = 1000
                .Letter = ""
                .Read_Only = True
                .SectionType = "E"c
                ' From here TabIndex steps by 2 instead of 4.
                .TabIndex = 134
            End With
            coll.Add(fld)

            fld = New CLS_Template_Fields
            With fld
                .Coord_X = 5
                .Coord_Y = 705
                .Description = "Visible"
                .FieldName = "Visible"
                .FieldType = TEMPLATE_FIELD_TYPE.INTEGER
                .isMandatory = False
                .Length = 0
                ' Visible is optional but, unlike the fields after Confirmed, still read-only and
                ' still given a TabIndex.
                .Letter = "V"
                .Read_Only = True
                .SectionType = "E"c
                .TabIndex = 136
            End With
            coll.Add(fld)

            fld = New CLS_Template_Fields
            With fld
                .Coord_X = 5
                .Coord_Y = 725
                .Description = "Confirmada/No confirmada"
                .FieldName = "Confirmed"
                .FieldType = TEMPLATE_FIELD_TYPE.INTEGER
                .isMandatory = False
                .Length = 0
                .Letter = "C"
                ' The only fields left editable are Confirmed, Notify, ScheduleConfigCode,
                ' IdMessageRef, AsuntoCod and IdTarea. All others are read-only.
                .Read_Only = False
                .SectionType = "E"c
                ' 140 is the last explicit TabIndex. The step from 136 to 140 is 4, not 2.
                .TabIndex = 140
            End With
            coll.Add(fld)

            ' From this field to the end, no TabIndex is assigned, so these fields keep the class
            ' default.
            fld = New CLS_Template_Fields
            With fld
                .Coord_X = 5
                .Coord_Y = 745
                .Description = "ModifiedBy"
                .FieldName = "ModifiedBy"
                .FieldType = TEMPLATE_FIELD_TYPE.STRING
                ' ModifiedBy, InvitedUser and Invited are mandatory text fields with no TabIndex,
                ' so their tab position depends on the class default rather than on the sequence
                ' above.
                .isMandatory = True
                .Length = 1000
                .Letter = ""
                .Read_Only = True
                .SectionType = "E"c
            End With
            coll.Add(fld)

            fld = New CLS_Template_Fields
            With fld
                .Coord_X = 5
                .Coord_Y = 765
                .Description = "InvitedUser"
                .FieldName = "InvitedUser"
                .FieldType = TEMPLATE_FIELD_TYPE.STRING
                .isMandatory = True
                .Length = 1000
                .Letter = ""
                .Read_Only = True
                .SectionType = "E"c
            End With
            coll.Add(fld)

            fld = New CLS_Template_Fields
            With fld
                .Coord_X = 5
                .Coord_Y = 785
                .Description = "Invited"
                .FieldName = "Invited"
                .FieldType = TEMPLATE_FIELD_TYPE.STRING
                .isMandatory = True
                .Length = 1000
                .Letter = ""
                .Read_Only = True
                .SectionType = "E"c
            End With
            coll.Add(fld)

            fld = New CLS_Template_Fields
            With fld
                .Coord_X = 5
                .Coord_Y = 805
                .Description = "IdUserc"
                .FieldName = "IdUserc"
                .FieldType = TEMPLATE_FIELD_TYPE.STRING
                .isMandatory = True
                ' IdUserc is a STRING despite the Id prefix, and with Length 1 it holds a single
                ' character.
                .Length = 1
                .Letter = ""
                .Read_Only = True
                .SectionType = "E"c
            End With
            coll.Add(fld)

            fld = New CLS_Template_Fields
            With fld
                .Coord_X = 5
                .Coord_Y = 825
                .Description = "Notify"
                .FieldName = "Notify"
                ' Notify is the only BOOLEAN field. It has the same name as the Notify property
                ' that NotifyActivity checks before creating a message.
                .FieldType = TEMPLATE_FIELD_TYPE.BOOLEAN
                .isMandatory = False
                ' Length 1 is set on this BOOLEAN field even though the DATE and INTEGER fields
                ' use 0.
                .Length = 1
                .Letter = ""
                ' Notify is editable, and NotifyActivity creates or updates a message only when
                ' the appointment's Notify is set.
                .Read_Only = False
                .SectionType = "E"c
            End With
            coll.Add(fld)

            fld = New CLS_Template_Fields
            With fld
                .Coord_X = 5
                .Coord_Y = 845
                .Description = "ScheduleConfigCode"
                ' ScheduleConfigCode has the same name as the property that NotifyActivity pairs
                ' with the activity Id to find an existing message.
                .FieldName = "ScheduleConfigCode"
                .FieldType = TEMPLATE_FIELD_TYPE.STRING
                .isMandatory = False
                .Length = 200
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"c
            End With
            coll.Add(fld)

            fld = New CLS_Template_Fields
            With fld
                .Coord_X = 5
                .Coord_Y = 865
                .Description = "IdMessageRef"
                ' IdMessageRef is an editable integer with no Letter, like IdTarea below. Neither
                ' has a TabIndex.
                .FieldName = "IdMessageRef"
                .FieldType = TEMPLATE_FIELD_TYPE.INTEGER
                .isMandatory = False
                .Length = 0
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"c
            End With
            coll.Add(fld)

            fld = New CLS_Template_Fields
            With fld
                .Coord_X = 5
                .Coord_Y = 885
                .Description = "AsuntoCod"
                ' AsuntoCod shares its 200-character Length with ScheduleConfigCode. Those two are
                ' the only fields at that length.
                .FieldName = "AsuntoCod"
                .FieldType = TEMPLATE_FIELD_TYPE.STRING
                .isMandatory = False
                .Length = 200
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"c
            End With
            coll.Add(fld)

            fld = New CLS_Template_Fields
            With fld
                .Coord_X = 5
                .Coord_Y = 905
                .Description = "IdTarea"
                .FieldName = "IdTarea"
                ' IdTarea is the last hand-built field, at Y 905. The names added afterwards
                ' through AddFields are placed by that helper, not by the coordinates set here.
                .FieldType = TEMPLATE_FIELD_TYPE.INTEGER
                .isMandatory = False
                .Length = 0
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"c
            End With
            coll.Add(fld)

            ' The other columns the data layer's CLS_ScheduleAppointment writes and reads.
            CLS_SinfCatalogBook.AddFields(coll,
                New String() {"SubActivityTypeName", "Supervisor", "Supervisor2", "AsignadoPor", "Subject", "Location", "Help2", "Help3", "HighPriority",
                              "Resultado", "Meta", "Enterado", "ReminderInfo"},
                New String() {"HelpId1", "HelpId2", "HelpId3", "StartHour", "StartMinute", "VolumeFrom", "VolumeTo", "NumberFrom", "NumberTo",
                              "IsbnFrom", "IsbnTo", "AllDay", "PercentComplete", "Type"},
                New String() {"EndDate", "EstimatedDate", "OriginalDate", "ReprogDate", "CancelationDate"})

            ' Assigned only after every field has been added, so a failure part way through leaves
            ' no result.
            _Result = coll
        Catch ex As Exception
            ' The "N: " prefix marks this console line. The exception itself is then rethrown to
            ' the caller without added text, so the caller sees the original message.
            Console.WriteLine("N: " & ex.Message)
            ' After the console line, the exception goes back to the caller and no collection is
            ' returned.
            Throw ex
        End Try

        ' Reached only when the Try completed, because the Catch always rethrows. The value is
        ' therefore the full collection, including the names AddFields appended.
        Return _Result
    End Function


End Class
End Namespace
