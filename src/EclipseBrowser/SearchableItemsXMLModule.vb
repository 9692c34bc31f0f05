''' <summary>
''' Holds one shared XML catalogue of searchable values, laid out as Group elements, each holding
''' Item elements. A group's attributes (FILETYPE, STEREOTYPE, TYPE, UNIT, PREFIX, TOKENPREFIX)
''' apply to all of its items. Where the group leaves them out, as in NOIN, each item carries its
''' own STEREOTYPE and TYPE. Items also repeat FILETYPE, TYPE or UNIT themselves, as SUNA, CRTI and
''' TRLE do. Every attribute value is a string, so readers must parse numbers and flags such as
''' COMP="2" or PREFIXED="True" themselves.
''' </summary>
Module SearchableItemsXMLModule
    ''' <summary>
    ''' Friend makes this field visible across the whole assembly as a single mutable XElement, so
    ''' an edit made through it is seen by every other reader. Item IDs are unique within a group
    ''' but not across groups: HIFL, KNRO and ANDO each appear under both JOAN and JOMO, so only the
    ''' group ID and item ID together pick out one entry. Items with the same TOKEN differ only by
    ''' COMP 1 to 3, as with the three PelvisAngles items. PREFIX and TOKENPREFIX each hold two
    ''' slash-separated alternatives. UNIT holds either a literal such as "mm" or a GROUP:PARAMETER
    ''' name such as POINT:ANGLE_UNITS. Some TRIN tokens are arithmetic over such names: read that
    ''' way, start 1, end 301 and rate 100 give TRLE 300 and TRLS 3.
    ''' </summary>
    Friend SearchableItemsXML As XElement = _
        <SearchableItems>
            <Group ID="SUME" NAME="Subject Measurements" STEREOTYPE="SUBJECTFILE" FILETYPE="MP" TYPE="Number">
                <Item ID="BOMA" NAME="Body Mass" TOKEN="$Bodymass" UNIT="kg"/>
                <Item ID="SUHE" NAME="Subject Height" TOKEN="$Height" UNIT="mm"/>
                <Item ID="INAS" NAME="Inter-ASIS distance" TOKEN="$InterAsisDistance" UNIT="mm"/>
                <Item ID="LELL" NAME="Left Leg Length" TOKEN="$LLegLength" UNIT="mm"/>
                <Item ID="RILL" NAME="Right Leg Length" TOKEN="$RLegLength" UNIT="mm"/>
                <Item ID="LEKW" NAME="Left Knee Width" TOKEN="$LKneeWidth" UNIT="mm"/>
                <Item ID="RIKW" NAME="Right Knee Width" TOKEN="$RKneeWidth" UNIT="mm"/>
                <Item ID="LEAW" NAME="Left Ankle Width" TOKEN="$LAnkleWidth" UNIT="mm"/>
                <Item ID="RIAW" NAME="Right Ankle Width" TOKEN="$RAnkleWidth" UNIT="mm"/>
                <Item ID="LETT" NAME="Left Tibial Torsion" TOKEN="$LTibialTorsion" UNIT="deg"/>
                <Item ID="RITT" NAME="Right Tibial Torsion" TOKEN="$RTibialTorsion" UNIT="deg"/>
                <Item ID="LETR" NAME="Left Thigh Rotation" TOKEN="$LThighRotation" UNIT="deg"/>
                <Item ID="RITR" NAME="Right Thigh Rotation" TOKEN="$RThighRotation" UNIT="deg"/>
                <Item ID="LESR" NAME="Left Shank Rotation" TOKEN="$LShankRotation" UNIT="deg"/>
                <Item ID="RISR" NAME="Right Shank Rotation" TOKEN="$RShankRotation" UNIT="deg"/>
            </Group>
            <Group ID="NOIN" NAME="Node Information" FILETYPE="ENF">
                <Item ID="TRNA" NAME="Trial name" STEREOTYPE="TRIAL" TYPE="Text" TOKEN="FILENAME"/>
                <Item ID="TRDA" NAME="Trial creation date" STEREOTYPE="TRIAL" TYPE="DateTime" TOKEN="CREATIONDATEANDTIME"/>
                <Item ID="TRDE" NAME="Trial description" STEREOTYPE="TRIAL" TYPE="Text" TOKEN="DESCRIPTION"/>
                <Item ID="TRNO" NAME="Trial notes" STEREOTYPE="TRIAL" TYPE="Text" TOKEN="NOTES"/>
                <Item ID="SUNA" NAME="Subject name" STEREOTYPE="SUBJECTFILE" FILETYPE="MP" TYPE="Text" TOKEN="SUBJECTNAME"/>
                <Item ID="SENA" NAME="Session name" STEREOTYPE="SESSION" TYPE="Text" TOKEN="FILENAME"/>
                <Item ID="PANO" NAME="Patient name" STEREOTYPE="SUBJECT" TYPE="Text" TOKEN="FILENAME"/>
                <Item ID="PACL" NAME="Patient classification name" STEREOTYPE="PATIENT_CLASSIFICATION" TYPE="Text" TOKEN="FILENAME"/>
                <Item ID="NICL" NAME="Trial Classification" STEREOTYPE="TRIAL" TYPE="Text" TOKEN="STAGES"/>
                <Item ID="NIGE" NAME="Gender" STEREOTYPE="ALL" TYPE="Text" TOKEN="GENDER"/>
                <Item ID="NISI" NAME="Side" STEREOTYPE="ALL" TYPE="Text" TOKEN="SIDE"/>
                <Item ID="NIDI" NAME="Diagnosis" STEREOTYPE="ALL" TYPE="Text" TOKEN="DIAGNOSIS"/>
                <Item ID="NIIN" NAME="Injury" STEREOTYPE="ALL" TYPE="Text" TOKEN="INJURY"/>
                <Item ID="NIPA" NAME="Pathology" STEREOTYPE="ALL" TYPE="Text" TOKEN="PATHOLOGY"/>
                <Item ID="NIAC" NAME="Activity" STEREOTYPE="ALL" TYPE="Text" TOKEN="ACTIVITY"/>
            Node Information
    </Group>
            <Group ID="JOAN" NAME="Joint Angles" FILETYPE="C3D" TYPE="TimeSeries" STEREOTYPE="TRIAL" PREFIX="Left /Right " TOKENPREFIX="L/R" UNIT="POINT:ANGLE_UNITS">
                <Item ID="PETI" NAME="Pelvic Tilt Angle" PREFIXED="True" TOKEN="PelvisAngles" COMP="1"/>
                <Item ID="PEOB" NAME="Pelvic Obliquity Angle" PREFIXED="True" TOKEN="PelvisAngles" COMP="2"/>
                <Item ID="PERO" NAME="Pelvic Rotation Angle" PREFIXED="True" TOKEN="PelvisAngles" COMP="3"/>
                <Item ID="HIFL" NAME="Hip Flex/Ext Angle" PREFIXED="True" TOKEN="HipAngles" COMP="1"/>
                <Item ID="HIAB" NAME="Hip Ab/Add Angle" PREFIXED="True" TOKEN="HipAngles" COMP="2"/>
                <Item ID="HIRO" NAME="Hip Rotation Angle" PREFIXED="True" TOKEN="HipAngles" COMP="3"/>
                <Item ID="KNFL" NAME="Knee Flex/Ext Angle" PREFIXED="True" TOKEN="KneeAngles" COMP="1"/>
                <Item ID="KNVA" NAME="Knee Valgus/Varus Angle" PREFIXED="True" TOKEN="KneeAngles" COMP="2"/>
                <Item ID="KNRO" NAME="Knee Rotation Angle" PREFIXED="True" TOKEN="KneeAngles" COMP="3"/>
                <Item ID="ANDO" NAME="Ankle Dorsi/Plantar Angle" PREFIXED="True" TOKEN="AnkleAngles" COMP="1"/>
                <Item ID="ANRO" NAME="Ankle Rotation Angle" PREFIXED="True" TOKEN="AnkleAngles" COMP="2"/>
                <Item ID="FOPR" NAME="Foot Progression Angle" PREFIXED="True" TOKEN="AnkleAngles" COMP="3"/>
            Joint Angles
    </Group>
            <Group ID="JOMO" NAME="Joint Moments" FILETYPE="C3D" TYPE="TimeSeries" STEREOTYPE="TRIAL" PREFIX="Left /Right " TOKENPREFIX="L/R" UNIT="POINT:MOMENT_UNITS">
                <Item ID="HIFL" NAME="Hip Flex/Ext Moment" PREFIXED="True" TOKEN="HipMoment" COMP="1"/>
                <Item ID="HIAB" NAME="Hip Ab/Add Moment" PREFIXED="True" TOKEN="HipMoment" COMP="2"/>
                <Item ID="HIRO" NAME="Hip Rotation Moment" PREFIXED="True" TOKEN="HipMoment" COMP="3"/>
                <Item ID="KNFL" NAME="Knee Flex/Ext Moment" PREFIXED="True" TOKEN="KneeMoment" COMP="1"/>
                <Item ID="KNVA" NAME="Knee Valgus/Varus Moment" PREFIXED="True" TOKEN="KneeMoment" COMP="2"/>
                <Item ID="KNRO" NAME="Knee Rotation Moment" PREFIXED="True" TOKEN="KneeMoment" COMP="3"/>
                <Item ID="ANDO" NAME="Ankle Dorsi/Plantar Moment" PREFIXED="True" TOKEN="AnkleMoment" COMP="1"/>
                <Item ID="ANAB" NAME="Ankle Ab/Add Moment" PREFIXED="True" TOKEN="AnkleMoment" COMP="2"/>
                <Item ID="ANRO" NAME="Ankle Rotation Moment" PREFIXED="True" TOKEN="AnkleMoment" COMP="3"/>
            Joint Moments
    </Group>
            <Group ID="TRIN" NAME="C3D File Information" FILETYPE="C3D" TYPE="Number" STEREOTYPE="TRIAL">
                <Item ID="CRTI" NAME="Creation time" TOKEN="CREATIONTIME" TYPE="DateTime"/>
                <Item ID="MOTI" NAME="Last modified time" TOKEN="MODIFIEDTIME" TYPE="DateTime"/>
                <Item ID="TRLE" NAME="Cropped Trial Length (Samples)" TOKEN="TRIAL:ACTUAL_END_FIELD - TRIAL:ACTUAL_START_FIELD" UNIT="Samples"/>
                <Item ID="TRLS" NAME="Cropped Trial Length (Seconds)" TOKEN="(TRIAL:ACTUAL_END_FIELD - TRIAL:ACTUAL_START_FIELD) / TRIAL:CAMERA_RATE" UNIT="s"/>
                <Item ID="CARA" NAME="Camera Rate (Hz)" TOKEN="TRIAL:CAMERA_RATE" UNIT="Hz"/>
                <Item ID="ANRA" NAME="Analog Rate (Hz)" TOKEN="ANALOG:RATE" UNIT="Hz"/>
                <Item ID="ANCO" NAME="Number of analog channels" TOKEN="ANALOG:USED"/>
                <Item ID="SUCO" NAME="Number of subjects" TOKEN="SUBJECTS:USED"/>
                <Item ID="SOWE" NAME="Software Version" TOKEN="MANUFACTURER:VERSION_LABEL" TYPE="Text"/>
            Trial Information
        </Group>
        </SearchableItems>
End Module
