' Appends new Patient, Doctor, Policy, Pharmacy and Prescription records to an in-memory XML
' document and writes the whole document to disk after each one. Every add function follows the
' same path: it finds the entity's container element by tag, creates and appends the new element,
' takes an Id from a counter kept under the PocketRx tag, writes the values as attributes, puts
' free text into child elements, and saves to the given file. All five functions share that
' counter call, so Ids come from one sequence across entity kinds. The new Id is returned to the
' caller.
Option Strict Off
Option Explicit On 
Imports System.Xml

Module XMLSchemaSupport

    '****************
    'Schema Additions
    '****************
    Public Function addPatient(ByRef oXML As XmlDocument, ByVal Name As String, _
                               ByVal Address As String, ByVal Telephone As String, _
                               ByVal SSN As String, ByVal DateOfBirth As String, _
                               ByVal EmgContact As String, ByVal EmgPhone As String, _
                               ByVal Allergies As String, ByVal MedCond As String, _
                               ByVal Notes As String, ByVal Sex As String, ByVal fileName As String) As Long
        'Adds a patient node to the xml with given attributes and element values
        '
        'Returns auto-incremented id=attribute value

        Dim x As String
        Dim mainNode As XmlNode
        Dim newNode As XmlNode
        Dim temp As Long

        'Add the newNode
        mainNode = GetNodeByTag(oXML, "Patients")
        ' The element is attached to its container before any attributes are set; if GetNodeByTag
        ' returns Nothing because the Patients container is absent, AppendChild throws before any
        ' Id is drawn and nothing is saved.
        newNode = oXML.CreateElement("Patient")
        mainNode.AppendChild(newNode)

        'Assign values
        'Id
        temp = incrementElementCount(oXML, "PocketRx", 1)
        ' All five add functions call incrementElementCount with the same PocketRx tag and a step
        ' of 1, so patients draw Ids from the same counter as doctors, policies, pharmacies and
        ' prescriptions.
        addAttribute(oXML, newNode.Attributes, "Id", CStr(temp))
        addAttribute(oXML, newNode.Attributes, "Name", Name)
        addAttribute(oXML, newNode.Attributes, "Address", Address)
        addAttribute(oXML, newNode.Attributes, "Telephone", Telephone)
        addAttribute(oXML, newNode.Attributes, "SSN", SSN)
        addAttribute(oXML, newNode.Attributes, "Date_of_Birth", DateOfBirth)
        addAttribute(oXML, newNode.Attributes, "Emg_Contact", EmgContact)
        addAttribute(oXML, newNode.Attributes, "Emg_Phone", EmgPhone)
        addAttribute(oXML, newNode.Attributes, "Sex", Sex)
        ' Only a Sex value equal to Female selects the girl icon; any other value, including an
        ' empty string, selects the boy icon, while the Sex text itself is stored unchanged above.
        If Sex = "Female" Then
            x = CStr(ICON_INDEX_PATIENT_GIRL)
        Else
            x = CStr(ICON_INDEX_PATIENT_BOY)
        End If
        ' The icon index is converted with CStr and stored as text, so each record carries its own
        ' icon choice.
        addAttribute(oXML, newNode.Attributes, "Image", x)

        ' Allergies, medical conditions and notes become child elements holding text rather than
        ' attributes, appended in this order.
        AddElementWithText(oXML, newNode, "Allergies", Allergies)
        AddElementWithText(oXML, newNode, "Med_Condition", MedCond)
        AddElementWithText(oXML, newNode, "Notes", Notes)

        ' The entire document is written to fileName on every add, so each record reaches disk at
        ' once; if Save throws, the new element stays in the in-memory document but not in the
        ' file.
        oXML.Save(fileName)
        ' Returns the same value written to the Id attribute, so the caller has it without reading
        ' the node back.
        addPatient = temp
    End Function

    Public Function addDoctor(ByRef oXML As XmlDocument, ByVal Name As String, _
                               ByVal Address As String, ByVal OfficePhone As String, _
                               ByVal MobilePhone As String, _
                               ByVal Pager As String, ByVal Fax As String, _
                               ByVal Notes As String, ByVal fileName As String) As Integer
        'Adds a doctor node to the xml with given attributes and element values
        '
        'Returns auto-incremented id=the value of the new <Doctor id=###>
        '  where IDs are shared amongst the Doctor, Pharmacy, and Insurance entities

        Dim x As String
        Dim mainNode As XmlNode
        Dim newNode As XmlNode
        Dim temp As Long

        'Add the newNode
        mainNode = GetNodeByTag(oXML, "Physicians")
        ' Doctors go under the Physicians container, not one named Doctors, using the same
        ' append-before-attributes order as addPatient.
        newNode = oXML.CreateElement("Doctor")
        mainNode.AppendChild(newNode)

        'Assign values
        'Id
        temp = incrementElementCount(oXML, "PocketRx", 1)
        addAttribute(oXML, newNode.Attributes, "Id", CStr(temp))
        addAttribute(oXML, newNode.Attributes, "Name", Name)
        addAttribute(oXML, newNode.Attributes, "Address", Address)
        addAttribute(oXML, newNode.Attributes, "Office_Phone", OfficePhone)
        addAttribute(oXML, newNode.Attributes, "Mobile_Phone", MobilePhone)
        addAttribute(oXML, newNode.Attributes, "Pager", Pager)
        addAttribute(oXML, newNode.Attributes, "Fax", Fax)
        ' Every doctor gets the same fixed icon; unlike patients there is no per-record choice.
        x = CStr(ICON_INDEX_DOCTORS)
        addAttribute(oXML, newNode.Attributes, "Image", x)
        AddElementWithText(oXML, newNode, "Notes", Notes)

        oXML.Save(fileName)
        ' temp is a Long but the function returns Integer; Option Strict Off lets the narrowing
        ' happen implicitly, and an Id beyond the Integer range would raise an overflow error at
        ' this assignment.
        addDoctor = temp
    End Function

    Public Function addInsurance(ByRef oXML As XmlDocument, ByVal Name As String, _
                               ByVal Description As String, ByVal Company As String, _
                               ByVal PolicyType As String, ByVal Patient As String, _
                               ByVal PolicyNo As String, ByVal GroupNo As String, _
                               ByVal EffectiveDate As String, ByVal Status As String, _
                               ByVal EmgRoom As String, ByVal UrgentCare As String, _
                               ByVal MentalHealth As String, ByVal Inpatient As String, _
                               ByVal Outpatient As String, ByVal Preventive As String, _
                               ByVal GenericFormulary As String, ByVal BrandNameFormulary As String, _
                               ByVal BrandNameNonFormulary As String, ByVal OverTheCounter As String, _
                               ByVal Other As String, ByVal Notes As String, _
                               ByVal fileName As String) As Integer
        'Adds a Policy node to the xml with given attributes and element values
        '
        'Returns auto-incremented id=the value of the new <Policy id=###>
        '  where IDs are shared amongst the Doctor, Pharmacy, and Insurance entities

        Dim x As String
        Dim mainNode As XmlNode
        Dim newNode As XmlNode
        Dim temp As Long

        'Add the newNode
        mainNode = GetNodeByTag(oXML, "Insurance")
        ' Policies are appended under the Insurance container with the element name Policy.
        newNode = oXML.CreateElement("Policy")
        mainNode.AppendChild(newNode)

        'Assign values
        'Id
        temp = incrementElementCount(oXML, "PocketRx", 1)
        ' The Patient value is stored exactly as passed; nothing here checks it against existing
        ' patient records.
        addAttribute(oXML, newNode.Attributes, "Id", CStr(temp))
        addAttribute(oXML, newNode.Attributes, "Name", Name)
        addAttribute(oXML, newNode.Attributes, "Description", Description)
        addAttribute(oXML, newNode.Attributes, "Company", Company)
        addAttribute(oXML, newNode.Attributes, "Policy_Type", PolicyType)
        addAttribute(oXML, newNode.Attributes, "Patient", Patient)
        addAttribute(oXML, newNode.Attributes, "Policy_No", PolicyNo)
        addAttribute(oXML, newNode.Attributes, "Group_No", GroupNo)
        addAttribute(oXML, newNode.Attributes, "Effective_Date", EffectiveDate)
        addAttribute(oXML, newNode.Attributes, "Status", Status)
        addAttribute(oXML, newNode.Attributes, "Emg_Room", EmgRoom)
        addAttribute(oXML, newNode.Attributes, "Urgent_Care", UrgentCare)
        addAttribute(oXML, newNode.Attributes, "Mental_Health", MentalHealth)
        addAttribute(oXML, newNode.Attributes, "Inpatient", Inpatient)
        addAttribute(oXML, newNode.Attributes, "Outpatient", Outpatient)
        addAttribute(oXML, newNode.Attributes, "Preventive", Preventive)
        addAttribute(oXML, newNode.Attributes, "Generic_Formulary", GenericFormulary)
        ' Generic_Non_Formulary has no matching parameter and is always written empty, so every
        ' new Policy still carries the attribute, placed between the two formulary attributes
        ' around it.
        addAttribute(oXML, newNode.Attributes, "Generic_Non_Formulary", "")
        addAttribute(oXML, newNode.Attributes, "Brand_Name_Formulary", BrandNameFormulary)
        addAttribute(oXML, newNode.Attributes, "Brand_Name_Non_Formulary", BrandNameNonFormulary)
        addAttribute(oXML, newNode.Attributes, "Over_the_Counter", OverTheCounter)
        addAttribute(oXML, newNode.Attributes, "Other", Other)
        ' Office_Copay is likewise always created empty so the attribute is present on each new
        ' Policy.
        addAttribute(oXML, newNode.Attributes, "Office_Copay", "")

        x = CStr(ICON_INDEX_INSURANCE)
        addAttribute(oXML, newNode.Attributes, "Image", x)
        AddElementWithText(oXML, newNode, "Notes", Notes)

        oXML.Save(fileName)
        ' As in addDoctor, the Long Id is narrowed to the Integer return type here.
        addInsurance = temp
    End Function

    Public Function addPharmacy(ByRef oXML As XmlDocument, ByVal Name As String, _
                               ByVal Address As String, ByVal PharmacyID As String, _
                               ByVal Pharmacist As String, _
                               ByVal Telephone As String, ByVal Fax As String, _
                               ByVal Website As String, ByVal Notes As String, _
                               ByVal fileName As String) As Integer
        'Adds a pharmacy node to the xml with given attributes and element values
        '
        'Returns auto-incremented id=the value of the new <Pharmacy id=###>
        '  where IDs are shared amongst the Doctor, Pharmacy, and Insurance entities

        Dim x As String
        Dim mainNode As XmlNode
        Dim newNode As XmlNode
        Dim temp As Long

        'Add the newNode
        mainNode = GetNodeByTag(oXML, "Pharmacies")
        newNode = oXML.CreateElement("Pharmacy")
        mainNode.AppendChild(newNode)

        'Assign values
        'Id
        temp = incrementElementCount(oXML, "PocketRx", 1)
        addAttribute(oXML, newNode.Attributes, "Id", CStr(temp))
        addAttribute(oXML, newNode.Attributes, "Name", Name)
        addAttribute(oXML, newNode.Attributes, "Address", Address)
        ' Pharmacy_ID holds the caller-supplied identifier and is separate from the generated Id
        ' attribute; this code does not relate the two.
        addAttribute(oXML, newNode.Attributes, "Pharmacy_ID", PharmacyID)
        addAttribute(oXML, newNode.Attributes, "Pharmacist", Pharmacist)

        addAttribute(oXML, newNode.Attributes, "Telephone", Telephone)
        addAttribute(oXML, newNode.Attributes, "Fax", Fax)
        addAttribute(oXML, newNode.Attributes, "Website", Website)
        x = CStr(ICON_INDEX_PHARMACY)
        addAttribute(oXML, newNode.Attributes, "Image", x)
        ' Only Notes becomes a child element for pharmacies; phone, fax and website stay
        ' attributes.
        AddElementWithText(oXML, newNode, "Notes", Notes)

        oXML.Save(fileName)
        addPharmacy = temp
    End Function

    Public Function addPrescription(ByRef oXML As XmlDocument, ByVal Name As String, _
                               ByVal Description As String, ByVal Pharmacy As String, _
                               ByVal Doctor As String, _
                               ByVal Patient As String, ByVal OriginDate As String, _
                               ByVal DateFilled As String, ByVal DiscardAfter As String, _
                               ByVal Status As String, ByVal Manufacturer As String, _
                               ByVal Take As String, ByVal TakeUnit As String, _
                               ByVal Every As String, ByVal EveryUnit As String, _
                               ByVal TakeReminder As String, ByVal StartDate As String, _
                               ByVal StartTime As String, ByVal EndDate As String, _
                               ByVal EndTime As String, ByVal HowLongType As String, _
                               ByVal Refills As String, ByVal RefillBy As String, _
                               ByVal RefillReminder As String, ByVal HowOftenType As String, _
                               ByVal RemindMe As String, ByVal ScheduleAwake As String, _
                               ByVal Notes As String, ByVal fileName As String, _
                               ByVal SchedStartTime As String, ByVal TimesPer As String, _
                               ByVal ForAmount As String, ByVal forunit As String) As Integer
        'Adds a Prescription node to the xml with given attributes and element values
        '
        'Returns auto-incremented id=the value of the new <Prescription id=###>
        '  where IDs are shared amongst the Prescription, Pharmacy, Doctor, and
        '  Insurance entities

        Dim x As String
        Dim mainNode As XmlNode
        Dim newNode As XmlNode
        Dim temp As Long

        'Add the newNode
        mainNode = GetNodeByTag(oXML, "Prescriptions")
        ' Prescriptions go under the Prescriptions container; a missing container makes
        ' AppendChild fail before an Id is drawn.
        newNode = oXML.CreateElement("Prescription")
        mainNode.AppendChild(newNode)

        'Assign values
        'Id
        temp = incrementElementCount(oXML, "PocketRx", 1)
        addAttribute(oXML, newNode.Attributes, "Id", CStr(temp))
        addAttribute(oXML, newNode.Attributes, "Name", Name)
        addAttribute(oXML, newNode.Attributes, "Description", Description)
        ' Pharmacy, Doctor and Patient are stored as the strings passed in, with no lookup against
        ' other records.
        addAttribute(oXML, newNode.Attributes, "Pharmacy", Pharmacy)
        addAttribute(oXML, newNode.Attributes, "Doctor", Doctor)
        addAttribute(oXML, newNode.Attributes, "Patient", Patient)
        addAttribute(oXML, newNode.Attributes, "Origin_Date", OriginDate)
        addAttribute(oXML, newNode.Attributes, "Date_Filled", DateFilled)
        addAttribute(oXML, newNode.Attributes, "Discard_After", DiscardAfter)
        addAttribute(oXML, newNode.Attributes, "Status", Status)
        addAttribute(oXML, newNode.Attributes, "Manufacturer", Manufacturer)
        addAttribute(oXML, newNode.Attributes, "Take", Take)
        addAttribute(oXML, newNode.Attributes, "Take_Unit", TakeUnit)
        addAttribute(oXML, newNode.Attributes, "Every", Every)
        addAttribute(oXML, newNode.Attributes, "Every_Unit", EveryUnit)
        addAttribute(oXML, newNode.Attributes, "Take_Reminder", TakeReminder)
        addAttribute(oXML, newNode.Attributes, "Start_Date", StartDate)
        ' The mapping does not follow parameter names: SchedStartTime fills Start_Time, while the
        ' StartTime parameter fills Between_Start_Time below, so callers must pass each time in
        ' the right parameter position.
        addAttribute(oXML, newNode.Attributes, "Start_Time", SchedStartTime)
        addAttribute(oXML, newNode.Attributes, "Between_Start_Time", StartTime)
        addAttribute(oXML, newNode.Attributes, "End_Date", EndDate)
        ' EndTime likewise fills Between_End_Time; there is no End_Time attribute, and End_Date
        ' comes from EndDate.
        addAttribute(oXML, newNode.Attributes, "Between_End_Time", EndTime)
        addAttribute(oXML, newNode.Attributes, "Refills", Refills)
        addAttribute(oXML, newNode.Attributes, "Refill_By", RefillBy)
        addAttribute(oXML, newNode.Attributes, "Refill_Reminder", RefillReminder)
        addAttribute(oXML, newNode.Attributes, "Schedule_Awake", ScheduleAwake)
        addAttribute(oXML, newNode.Attributes, "Remind_Me", RemindMe)
        ' HowLongType and HowOftenType are written after the reminder fields although they come
        ' earlier in the signature; attribute order follows these calls.
        addAttribute(oXML, newNode.Attributes, "How_Long_Type", HowLongType)
        addAttribute(oXML, newNode.Attributes, "How_Often_Type", HowOftenType)
        addAttribute(oXML, newNode.Attributes, "Times_Per", TimesPer)
        addAttribute(oXML, newNode.Attributes, "For_Amount", ForAmount)
        addAttribute(oXML, newNode.Attributes, "For_Unit", forunit)
        ' Prescription_ID has no parameter and is always created empty so the attribute exists on
        ' every new prescription.
        addAttribute(oXML, newNode.Attributes, "Prescription_ID", "")

        x = CStr(ICON_INDEX_PRESCRIPTION)
        addAttribute(oXML, newNode.Attributes, "Image", x)
        AddElementWithText(oXML, newNode, "Notes", Notes)
        ' An Oid_List child element with empty text is created next to Notes, so each new
        ' prescription starts with the element present.
        AddElementWithText(oXML, newNode, "Oid_List", "")

        oXML.Save(fileName)
        ' The shared Long Id is narrowed to Integer on return, as in every add function here
        ' except addPatient, which returns Long.
        addPrescription = temp
    End Function

End Module
