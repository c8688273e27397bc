''' <summary>
''' Every member is a Public Const, so its value is copied into calling code when that code
''' compiles. A changed value reaches other projects only after they are rebuilt. Each key text
''' names one setting, and two constants with the same text name the same setting. Values saved
''' under an old key text are not reached by a new one.
''' </summary>
Public Module modConstants_Preferences

    ''' <summary>
    ''' Only the FTO recent-document keys in this module start with this text. The FTO count key
    ''' cannot be formed from it plus the plain count key.
    ''' </summary>
    Public Const gstrFTO_PROPERTY_NAME_PREFIX As String = "FTO_"
    ''' <summary>
    ''' No key text in this module starts with "LE_".
    ''' </summary>
    Public Const gstrLE_PROPERTY_NAME_PREFIX As String = "LE_"

#Region "Use for Done/Close Task preference"
    ''' <summary>
    ''' In this region each key text is the constant name without "gstrPREF_".
    ''' </summary>
    Public Const gstrPREF_SHOWWELCOMESCREEN As String = "SHOWWELCOMESCREEN"
    ''' <summary>
    ''' Only the key text is held here; no default value or type is declared for the setting, so
    ''' what a missing OPENLASTSCRIPTPROJECT entry means is settled by whichever code reads it. The
    ''' same holds for every String key constant in the module.
    ''' </summary>
    Public Const gstrPREF_OPENLASTSCRIPTPROJECT As String = "OPENLASTSCRIPTPROJECT"

    ''' <summary>
    ''' The key text runs its words together with no separator, and no shorter constant in the
    ''' module names any part of it, so "VIEWCENTERSTARTUPVIEW" is only ever matched as a whole.
    ''' </summary>
    Public Const gstrPREF_VIEWCENTERSTARTUPVIEW As String = "VIEWCENTERSTARTUPVIEW"
    ''' <summary>
    ''' Nothing in the module lists the keys of this region together. A key added beside STAYONTOP
    ''' therefore belongs to no collection of keys defined here, and has to be handled wherever
    ''' these four are handled.
    ''' </summary>
    Public Const gstrPREF_STAYONTOP As String = "STAYONTOP"
#End Region

#Region "Preferences_RecentDoc"

    ''' <summary>
    ''' This key already includes the "FTO_" text and is used as written, not built from the prefix.
    ''' </summary>
    Public Const gstrFTO_PREF_RECENTDOC_PARENT_USER_GUID As String = "FTO_RECENTDOC_PARENT_USER_GUID"

    ''' <summary>
    ''' A starts-with test on gstrFTO_PREF_RECENTDOC_PREFIX, "FTO_RECENTDOC", matches this key, the
    ''' parent user GUID key and the FTO display-count key, since all three begin with those
    ''' thirteen characters. Code that collects FTO recent-document keys by that prefix meets all
    ''' three of them.
    ''' </summary>
    Public Const gstrFTO_PREF_RECENTDOC_COUNT As String = "FTO_RECENTDOC_COUNT"
    ''' <summary>
    ''' This is typed String and holds a key name, not a number. Here "FTO_" &amp;
    ''' "RECENTDOC_MAX_DISPLAY_COUNT" does give exactly this text, unlike the count key.
    ''' </summary>
    Public Const glngFTO_PREF_RECENTDOC_MAX_DISPLAY_COUNT As String = "FTO_RECENTDOC_MAX_DISPLAY_COUNT"
    ''' <summary>
    ''' Equals gstrFTO_PROPERTY_NAME_PREFIX &amp; gstrPREF_RECENTDOC_PREFIX, that is "FTO_" &amp;
    ''' "RECENTDOC" = "FTO_RECENTDOC". If any of the three changes, the other two no longer line up.
    ''' </summary>
    Public Const gstrFTO_PREF_RECENTDOC_PREFIX As String = "FTO_RECENTDOC"
#End Region

#Region "Used for Recent Documents node in actions list preferences"
    ''' <summary>
    ''' This is the only numeric value in the recent-document groups, and it matches the twenty slot
    ''' keys RECENTDOC01 to RECENTDOC20 below. Raising it needs new slot constants as well. Past 99
    ''' the two-digit pattern ends, so slot 100 would be "RECENTDOC100", three digits.
    ''' </summary>
    Public Const glngPREF_RECENTDOC_MAX_COUNT As Integer = 20
    ''' <summary>
    ''' This is typed String and holds the key under which the display limit is kept, not the limit
    ''' itself. The fixed upper bound is the Integer glngPREF_RECENTDOC_MAX_COUNT above.
    ''' </summary>
    Public Const glngPREF_RECENTDOC_MAX_DISPLAY_COUNT As String = "RECENTDOC_MAX_DISPLAY_COUNT"

    ''' <summary>
    ''' The count key "RECENTDOCCOUNT" and the display key "RECENTDOC_MAX_DISPLAY_COUNT" also begin
    ''' with this text. A plain starts-with test on "RECENTDOC" therefore matches them as well as
    ''' the twenty numbered slots.
    ''' </summary>
    Public Const gstrPREF_RECENTDOC_PREFIX As String = "RECENTDOC"
    ''' <summary>
    ''' Prepending gstrFTO_PROPERTY_NAME_PREFIX to this key gives "FTO_" &amp; "RECENTDOCCOUNT" =
    ''' "FTO_RECENTDOCCOUNT". That is not gstrFTO_PREF_RECENTDOC_COUNT, which is
    ''' "FTO_RECENTDOC_COUNT". The FTO count key must be taken from its own constant, not built from
    ''' this one.
    ''' </summary>
    Public Const gstrPREF_RECENTDOCCOUNT As String = "RECENTDOCCOUNT"
    ''' <summary>
    ''' Each slot key is gstrPREF_RECENTDOC_PREFIX followed by the slot number padded to two digits.
    ''' For example, slot 7 is "RECENTDOC" &amp; "07" = "RECENTDOC07". Slots run from 01 to 20;
    ''' there is no 00.
    ''' </summary>
    Public Const gstrPREF_RECENTDOC_01 As String = "RECENTDOC01"
    ''' <summary>
    ''' Padding to two digits keeps text order the same as slot order: "RECENTDOC02" sorts before
    ''' "RECENTDOC10". Without padding, "RECENTDOC2" would sort after "RECENTDOC10", because the
    ''' character "2" comes after "1". Code that orders these keys as strings depends on the fixed
    ''' width.
    ''' </summary>
    Public Const gstrPREF_RECENTDOC_02 As String = "RECENTDOC02"
    Public Const gstrPREF_RECENTDOC_03 As String = "RECENTDOC03"
    Public Const gstrPREF_RECENTDOC_04 As String = "RECENTDOC04"
    Public Const gstrPREF_RECENTDOC_05 As String = "RECENTDOC05"
    Public Const gstrPREF_RECENTDOC_06 As String = "RECENTDOC06"
    Public Const gstrPREF_RECENTDOC_07 As String = "RECENTDOC07"
    Public Const gstrPREF_RECENTDOC_08 As String = "RECENTDOC08"
    Public Const gstrPREF_RECENTDOC_09 As String = "RECENTDOC09"
    ''' <summary>
    ''' Removing the nine characters of "RECENTDOC" from this key leaves "10", a slot number. The
    ''' same step on "RECENTDOCCOUNT" leaves "COUNT", and on "RECENTDOC_MAX_DISPLAY_COUNT" it leaves
    ''' "_MAX_DISPLAY_COUNT". Code that turns the remainder into a number has to skip or reject
    ''' those two keys.
    ''' </summary>
    Public Const gstrPREF_RECENTDOC_10 As String = "RECENTDOC10"
    Public Const gstrPREF_RECENTDOC_11 As String = "RECENTDOC11"
    Public Const gstrPREF_RECENTDOC_12 As String = "RECENTDOC12"
    Public Const gstrPREF_RECENTDOC_13 As String = "RECENTDOC13"
    Public Const gstrPREF_RECENTDOC_14 As String = "RECENTDOC14"
    Public Const gstrPREF_RECENTDOC_15 As String = "RECENTDOC15"
    Public Const gstrPREF_RECENTDOC_16 As String = "RECENTDOC16"
    Public Const gstrPREF_RECENTDOC_17 As String = "RECENTDOC17"
    Public Const gstrPREF_RECENTDOC_18 As String = "RECENTDOC18"
    Public Const gstrPREF_RECENTDOC_19 As String = "RECENTDOC19"
    ''' <summary>
    ''' A loop from 1 to glngPREF_RECENTDOC_MAX_COUNT builds keys up to "RECENTDOC20", this one, and
    ''' then stops. Slot 21 would be "RECENTDOC21", which no constant here names, so any count above
    ''' 20 yields keys that fall outside this list.
    ''' </summary>
    Public Const gstrPREF_RECENTDOC_20 As String = "RECENTDOC20"
#End Region

#Region "Used for Lookup Lists"
    ''' <summary>
    ''' These are short key texts with no LOOKUPLISTS part, so they must differ from every other key
    ''' text in the module.
    ''' </summary>
    Public Const gstrPREF_LOOKUPLISTS_COLKEEPOPEN As String = "COLKEEPOPEN"
    ''' <summary>
    ''' The two lookup-list keys differ only in their first three letters, "COL" and "ROW", and both
    ''' end in "KEEPOPEN". Among the module's keys, an ends-with test on "KEEPOPEN" selects exactly
    ''' this pair.
    ''' </summary>
    Public Const gstrPREF_LOOKUPLISTS_ROWKEEPOPEN As String = "ROWKEEPOPEN"
#End Region

#Region "Use for E-mail Properties Preference"
    ''' <summary>
    ''' These are server-level e-mail keys. They start with "EMAIL", as the per-message defaults
    ''' further down do.
    ''' </summary>
    Public Const gstrPREF_EMAILSMTPSERVERNAME As String = "EMAILSMTPSERVERNAME"
    ''' <summary>
    ''' The port key holds only a name. The three Integer constants in this module are the
    ''' recent-document maximum and the two window size values, so nothing here states that the port
    ''' is stored or read as a number.
    ''' </summary>
    Public Const gstrPREF_EMAILPORT As String = "EMAILPORT"
    ''' <summary>
    ''' "EMAILENABLESSL" and "EMAILREQAUTH" name separate settings. Nothing in this module links one
    ''' to the other, or to the user name and password keys that follow.
    ''' </summary>
    Public Const gstrPREF_EMAILENABLESSL As String = "EMAILENABLESSL"
    Public Const gstrPREF_EMAILREQAUTH As String = "EMAILREQAUTH"
    ''' <summary>
    ''' EMAILUSERNAME and SQLUSERNAME in the database region both end in "USERNAME", but they are
    ''' distinct texts, so an e-mail user name and an SQL user name are stored apart. An ends-with
    ''' test on "USERNAME" returns both.
    ''' </summary>
    Public Const gstrPREF_EMAILUSERNAME As String = "EMAILUSERNAME"
    ''' <summary>
    ''' The constant is the key name only. The module holds no password or other value, and nothing
    ''' here sets how the value stored under this key is kept.
    ''' </summary>
    Public Const gstrPREF_EMAILPASSWORD As String = "EMAILPASSWORD"
    Public Const gstrPREF_EMAILDISPLAYNAME As String = "EMAILDISPLAYNAME"
#End Region

#Region "Used for Default Paths Preferences"
    ''' <summary>
    ''' Five of the six keys in this region begin with "DEFAULT"; FILE_ACTION_DEFAULT_PATH does not.
    ''' A starts-with test on "DEFAULT" also matches many unrelated keys, such as
    ''' DEFAULTBYPASSMOUSE, DEFAULTX, DEFAULTWIDTH, DEFAULTRUNSPEED and DEFAULTSQLSERVER, so it
    ''' cannot pick out the path keys alone.
    ''' </summary>
    Public Const gstrPREF_DEFAULTSCRIPTPROJECTPATH As String = "DEFAULTSCRIPTPROJECTPATH"
    Public Const gstrPREF_DEFAULTDATABASEPATH As String = "DEFAULTDATABASEPATH"
    Public Const gstrPREF_DEFAULTTEMPLATESPATH As String = "DEFAULTTEMPLATESPATH"
    ''' <summary>
    ''' This is the only key in the paths region that keeps underscores, and the only one here with
    ''' a matching label constant, gstrPREF_FIELDNAME_FILE_ACTION_DEFAULT_PATH. Its text also begins
    ''' with "FILE_", so a starts-with test on "FILE_" meant for the file action groups picks it up
    ''' as well.
    ''' </summary>
    Public Const gstrPREF_FILE_ACTION_DEFAULT_PATH As String = "FILE_ACTION_DEFAULT_PATH"
    Public Const gstrPREF_DEFAULTVBSCRIPTPATH As String = "DEFAULTVBSCRIPTPATH"
    ''' <summary>
    ''' The last path key ends in "FOLDER" rather than "PATH". An ends-with test on "PATH" therefore
    ''' finds the other five keys of this region but not this one.
    ''' </summary>
    Public Const gstrPREF_DEFAULTIMAGEACTIONSFOLDER As String = "DEFAULTIMAGEACTIONSFOLDER"
#End Region

#Region "Used for Default Properties"

    ''' <summary>
    ''' A starts-with test on "SELECT" matches both this key and SELECTITEMDEFAULT further down.
    ''' Only the full text "SELECTOR" separates them.
    ''' </summary>
    Public Const gstrPREF_SELECTOR As String = "SELECTOR"

#Region "Image Properties Preference"
    ''' <summary>
    ''' Here the underscore in the constant name does not appear in the key: BORDERIMAGE_BORDERSIZE
    ''' becomes "BORDERIMAGEBORDERSIZE". In this region, dropping "gstrPREF_" from a constant name
    ''' does not give its key.
    ''' </summary>
    Public Const gstrPREF_BORDERIMAGE_BORDERSIZE As String = "BORDERIMAGEBORDERSIZE"
    ''' <summary>
    ''' Five of the six image keys begin with "BOX"; only the border size key does not. A
    ''' starts-with test on "BOX" therefore returns the box settings without the border size.
    ''' </summary>
    Public Const gstrPREF_BOX_COLOR As String = "BOXCOLOR"
    ''' <summary>
    ''' "BOXDISPLAYTIME" is the opening part of "BOXDISPLAYTIMETYPE" on the next line. A starts-with
    ''' test on the shorter key matches both, and only an exact comparison tells the display time
    ''' from its type.
    ''' </summary>
    Public Const gstrPREF_BOX_DISPLAYTIME As String = "BOXDISPLAYTIME"
    ''' <summary>
    ''' As it stands, the name of this constant begins "gsrtPREF_", so a search for names beginning
    ''' "gstrPREF_" does not list it. The same holds for the other gsrtPREF_ constants in this
    ''' module.
    ''' </summary>
    Public Const gsrtPREF_BOX_DISPLAYTIMETYPE As String = "BOXDISPLAYTIMETYPE"
    Public Const gstrPREF_BOX_THICKNESS As String = "BOXSTHICKNESS"
    Public Const gsrtPREF_BOX_TRANSPARENCY As String = "BOXTRANSPARENCY"
#End Region

#Region "Behavior Properties Preference"
    ''' <summary>
    ''' DEFAULTBYPASSMOUSE is a behaviour key, but it begins with "DEFAULT", as most of the default
    ''' path keys do. A starts-with test on "DEFAULT" therefore mixes the two regions.
    ''' </summary>
    Public Const gstrPREF_DEFAULTBYPASSMOUSE As String = "DEFAULTBYPASSMOUSE"

    ''' <summary>
    ''' "CHECKBOXCLICKBEHAVIOR" contains "BOX" but does not begin with it. A starts-with test on
    ''' "BOX" for the image keys leaves it out, while a contains test takes it in.
    ''' </summary>
    Public Const gstrPREF_CHECKBOXCLICKBEHAVIOR As String = "CHECKBOXCLICKBEHAVIOR"

    ''' <summary>
    ''' These keys are separate from FULLSPEED and DEFAULTRUNSPEED in the debugging region, so
    ''' setting one pair leaves the other unchanged.
    ''' </summary>
    Public Const gstrPREF_CHANGESPEED_FULLSPEED As String = "CHANGESPEEDFULLSPEED"
    ''' <summary>
    ''' This key ends in "RUNSPEED", as DEFAULTRUNSPEED in the debugging region does. An ends-with
    ''' test on "RUNSPEED" therefore matches both, although they are separate settings.
    ''' </summary>
    Public Const gstrPREF_CHANGESPEED_RUNSPEED As String = "CHANGESPEEDRUNSPEED"

    ''' <summary>
    ''' The clear-field record keys mirror the mark-record and unmark-record groups in TARGETRECORD,
    ''' STARTRECORD and ENDRECORD. They have no SPECIFICRECORD key, and they add CLEARTYPE. Code
    ''' that handles the three groups with one field list needs to allow for that difference.
    ''' </summary>
    Public Const gsrtPREF_CLEARFIELD_CLEARTYPE As String = "CLEARFIELDCLEARTYPE"
    Public Const gsrtPREF_CLEARFIELD_TARGETRECORD As String = "CLEARFIELDTARGETRECORD"
    Public Const gsrtPREF_CLEARFIELD_STARTRECORD As String = "CLEARFIELDSTARTRECORD"
    Public Const gsrtPREF_CLEARFIELD_ENDRECORD As String = "CLEARFIELDENDRECORD"

    ''' <summary>
    ''' "CLEARVARIABLE" begins with "CLEAR", as the four clear-field keys do. A starts-with test on
    ''' "CLEAR" takes in five keys, while one on "CLEARFIELD" takes only the four.
    ''' </summary>
    Public Const gsrtPREF_CLEAR_VARIABLE As String = "CLEARVARIABLE"

    ''' <summary>
    ''' "CLOSEIMAGESAVEIMAGETO" and the save-image key "SAVEIMAGESAVEIMAGETO" are different texts,
    ''' so the close-image and save-image actions keep separate destination settings.
    ''' </summary>
    Public Const gstrPREF_CLOSEIMAGE_SAVEIMAGETO As String = "CLOSEIMAGESAVEIMAGETO"
    ''' <summary>
    ''' Its key differs from the save-image overwrite key only in its first word, "CLOSE" in place
    ''' of "SAVE", so the two overwrite choices are stored apart.
    ''' </summary>
    Public Const gstrPREF_CLOSEIMAGE_OVERWRITEEXISTINTGFILE As String = "CLOSEIMAGEOVERWRITEEXISTINGFILE"
    ''' <summary>
    ''' This key text has no CLOSEIMAGE part, so it must stay distinct from any other "SAVEIMAGE…"
    ''' key.
    ''' </summary>
    Public Const gstrPREF_CLOSEIMAGE_SAVEIMAGEBEFORECLOSING As String = "SAVEIMAGEBEFORECLOSING"

    ''' <summary>
    ''' "MARKCURRENTRECORD" and "DELETEFILE" carry no CLOSEDATA part. Any other constant given the
    ''' same text would share the setting.
    ''' </summary>
    Public Const gstrPREF_CLOSEDATA_MARKCURRENTRECORD As String = "MARKCURRENTRECORD"
    ''' <summary>
    ''' "DELETEFILE" sits in the close-data group but does not begin with "CLOSE". A starts-with
    ''' test on "CLOSE" finds the close-image keys, CLOSESAVEOPTION and CLOSEONLYWHENRUNNING. It
    ''' misses this key, MARKCURRENTRECORD and the two keys that end in BEFORECLOSING.
    ''' </summary>
    Public Const gstrPREF_CLOSEDATA_DELETEFILE As String = "DELETEFILE"

    ''' <summary>
    ''' "MARKRECORDBEFORECLOSING" begins with "MARKRECORD", as the four mark-record keys further
    ''' down do. A starts-with test on "MARKRECORD" therefore returns five keys, and this close-app
    ''' key is among them.
    ''' </summary>
    Public Const gstrPREF_CLOSEAPP_MARKRECORDBEFORECLOSING As String = "MARKRECORDBEFORECLOSING"
    ''' <summary>
    ''' The key text is "CLOSESAVEOPTION", with no "APP" part. Nothing in this module ties it to the
    ''' three option sentences that follow; the link rests only on position and name.
    ''' </summary>
    Public Const gstrPREF_CLOSEAPP_SAVEOPTION As String = "CLOSESAVEOPTION"
    ''' <summary>
    ''' These three are readable sentences rather than upper-case key names. Any text compared with
    ''' them depends on the exact wording here.
    ''' </summary>
    Public Const gstrCLOSEAPP_OPTION_SAVE As String = "Save changes automatically"
    ''' <summary>
    ''' The three option sentences start with different words, "Save", "Discard" and "Prompt", so
    ''' the first word alone tells them apart. The first two also share the ending "changes
    ''' automatically".
    ''' </summary>
    Public Const gstrCLOSEAPP_OPTION_DISCARD As String = "Discard changes automatically"
    ''' <summary>
    ''' "Prompt to save changes" contains the word "save". When letter case is ignored, a contains
    ''' test on "save" matches both this sentence and "Save changes automatically".
    ''' </summary>
    Public Const gstrCLOSEAPP_OPTION_PROMPT As String = "Prompt to save changes"
    ''' <summary>
    ''' Shares its key text with gstrPREF_SAVEPROJECT_ONLYWHENRUNNING further down. Both constants
    ''' name one setting, so edit the two together or not at all.
    ''' </summary>
    Public Const gstrPREF_CLOSEAPP_ONLYWHENRUNNING As String = "CLOSEONLYWHENRUNNING"

    ''' <summary>
    ''' Both copy-data settings, ADJUSTCAPITALIZATION and REMOVESPACES, have a companion key that
    ''' ends in "DEFAULT". The send-data group further down has the first two settings but no
    ''' DEFAULT companions.
    ''' </summary>
    Public Const gstrPREF_COPYDATAADJUSTCAPITALIZATION As String = "COPYDATAADJUSTCAPITALIZATION"
    ''' <summary>
    ''' This default key is not the adjust key plus "DEFAULT": it drops "ADJUST", so
    ''' "COPYDATAADJUSTCAPITALIZATION" is not a prefix of it. The remove-spaces pair works
    ''' differently, since "COPYDATAREMOVESPACES" &amp; "DEFAULT" gives exactly
    ''' "COPYDATAREMOVESPACESDEFAULT".
    ''' </summary>
    Public Const gstrPREF_COPYDATACAPITALIZATIONDEFAULT As String = "COPYDATACAPITALIZATIONDEFAULT"
    Public Const gstrPREF_COPYDATAREMOVESPACES As String = "COPYDATAREMOVESPACES"
    Public Const gstrPREF_COPYDATAREMOVESPACESDEFAULT As String = "COPYDATAREMOVESPACESDEFAULT"

    ''' <summary>
    ''' "DDEDEFAULTCHANNEL" is the only key in the module that starts with "DDE", so no prefix test
    ''' aimed at other actions reaches it.
    ''' </summary>
    Public Const gstrPREF_DDEDEFAULTCHANNEL As String = "DDEDEFAULTCHANNEL"

    ''' <summary>
    ''' There is one key per unit plus DELAYDEFAULTUNITS. The seconds key uses "SECS" while the
    ''' other two spell the unit in full.
    ''' </summary>
    Public Const gstrPREF_DELAY_DEFAULT_SECONDS As String = "DELAYDEFAULTSECS"
    ''' <summary>
    ''' "DELAYDEFAULT" begins all four delay keys, DELAYDEFAULTUNITS included. The milliseconds and
    ''' minutes keys share their first fourteen characters, "DELAYDEFAULTMI", and differ only from
    ''' the fifteenth character on, L against N.
    ''' </summary>
    Public Const gstrPREF_DELAY_DEFAULT_MILLISECONDS As String = "DELAYDEFAULTMILLISECONDS"
    Public Const gstrPREF_DELAY_DEFAULT_MINUTES As String = "DELAYDEFAULTMINUTES"
    ''' <summary>
    ''' The units key sits beside the three amount keys under the same "DELAYDEFAULT" start. Code
    ''' that treats every key with that start as an amount will also meet this units key.
    ''' </summary>
    Public Const gstrPREF_DELAY_DEFAULT_UNITS As String = "DELAYDEFAULTUNITS"

    ''' <summary>
    ''' These per-message keys share the "EMAIL" start with the server keys above. A starts-with
    ''' test on "EMAIL" selects both sets.
    ''' </summary>
    Public Const gstrPREF_EMAILTO As String = "EMAILTO"
    Public Const gstrPREF_EMAILCC As String = "EMAILCC"
    Public Const gstrPREF_EMAILBCC As String = "EMAILBCC"
    Public Const gstrPREF_EMAILREPLYTO As String = "EMAILREPLYTO"
    Public Const gstrPREF_EMAILSUBJECT As String = "EMAILSUBJECT"
    ''' <summary>
    ''' "EMAILATTACHMENT" is a single key holding a single value. The module gives it no numbered
    ''' companion keys of the kind it gives the recent-document slots.
    ''' </summary>
    Public Const gstrPREF_EMAILATTACHMENT As String = "EMAILATTACHMENT"
    ''' <summary>
    ''' "EMAILMESSAGE" and the display-message key "DISPLAYMESSAGEDEFAULTTYPE" both contain
    ''' "MESSAGE", so a contains test on that word crosses the e-mail and display-message groups.
    ''' </summary>
    Public Const gstrPREF_EMAILMESSAGE As String = "EMAILMESSAGE"
    Public Const gstrPREF_EMAILPRIORITY As String = "EMAILPRIORITY"
    Public Const gstrPREF_EMAILFORMAT As String = "EMAILFORMAT"

    ''' <summary>
    ''' The next key, "CURSORWAITFOR", is the first thirteen characters of "CURSORWAITFORCHANGE". A
    ''' starts-with test on it matches both keys, and only an exact comparison separates them.
    ''' </summary>
    Public Const gstrPREF_CURSOR_WAITFORCHANGE As String = "CURSORWAITFORCHANGE"
    Public Const gstrPREF_CURSOR_WAITFOR As String = "CURSORWAITFOR"
    ''' <summary>
    ''' A starts-with test on "CURSOR" finds these three keys. It does not find the wait-for-cursor
    ''' key near the end of the module, whose text begins "WAITFORCURSOR".
    ''' </summary>
    Public Const gstrPREF_CURSOR_MAXWAITTIME As String = "CURSORMAXWAITTIME"

    ''' <summary>
    ''' From here through the folder rename group, each key text is the constant name without
    ''' "gstrPREF_", with underscores kept. For example, gstrPREF_FILE_COPY_DEFAULT_SUBFOLDERS is
    ''' "FILE_COPY_DEFAULT_SUBFOLDERS". Elsewhere in this module, underscores in the name mostly do
    ''' not appear in the key. Each attribute flag here (ARCHIVE, COMPRESSED, HIDDEN, READONLY,
    ''' SYSTEM) has a matching _OPERATOR key. CREATEDDATE, MODIFIEDDATE and FILESIZE each have both
    ''' an _OPERATOR and a _VALUE key. The other seven file and folder groups repeat this layout.
    ''' </summary>
    Public Const gstrPREF_FILE_COPY_DEFAULT_SUBFOLDERS As String = "FILE_COPY_DEFAULT_SUBFOLDERS"
    ''' <summary>
    ''' Every key in the eight file and folder groups joins object, action, "DEFAULT" and field with
    ''' underscores. For example, "FILE" &amp; "_" &amp; "COPY" &amp; "_DEFAULT_" &amp; "OVERWRITE"
    ''' gives "FILE_COPY_DEFAULT_OVERWRITE". Because "FILE_" and "FOLDER_" differ from the second
    ''' letter on, no file key is a prefix of a folder key.
    ''' </summary>
    Public Const gstrPREF_FILE_COPY_DEFAULT_OVERWRITE As String = "FILE_COPY_DEFAULT_OVERWRITE"
    ''' <summary>
    ''' The ATTRIBUTES key has no _OPERATOR or _VALUE companion. It stands ahead of the five flag
    ''' keys and their operators, which follow it in the same order each time: ARCHIVE, COMPRESSED,
    ''' HIDDEN, READONLY, SYSTEM.
    ''' </summary>
    Public Const gstrPREF_FILE_COPY_DEFAULT_ATTRIBUTES As String = "FILE_COPY_DEFAULT_ATTRIBUTES"
    Public Const gstrPREF_FILE_COPY_DEFAULT_ARCHIVE As String = "FILE_COPY_DEFAULT_ARCHIVE"
    Public Const gstrPREF_FILE_COPY_DEFAULT_COMPRESSED As String = "FILE_COPY_DEFAULT_COMPRESSED"
    Public Const gstrPREF_FILE_COPY_DEFAULT_HIDDEN As String = "FILE_COPY_DEFAULT_HIDDEN"
    Public Const gstrPREF_FILE_COPY_DEFAULT_READONLY As String = "FILE_COPY_DEFAULT_READONLY"
    Public Const gstrPREF_FILE_COPY_DEFAULT_SYSTEM As String = "FILE_COPY_DEFAULT_SYSTEM"
    ''' <summary>
    ''' Each operator key is its flag key with "_OPERATOR" appended: "FILE_COPY_DEFAULT_ARCHIVE"
    ''' &amp; "_OPERATOR" = "FILE_COPY_DEFAULT_ARCHIVE_OPERATOR". The flag key is therefore a prefix
    ''' of its operator key, and a starts-with test on the flag key matches both.
    ''' </summary>
    Public Const gstrPREF_FILE_COPY_DEFAULT_ARCHIVE_OPERATOR As String = "FILE_COPY_DEFAULT_ARCHIVE_OPERATOR"
    Public Const gstrPREF_FILE_COPY_DEFAULT_COMPRESSED_OPERATOR As String = "FILE_COPY_DEFAULT_COMPRESSED_OPERATOR"
    Public Const gstrPREF_FILE_COPY_DEFAULT_HIDDEN_OPERATOR As String = "FILE_COPY_DEFAULT_HIDDEN_OPERATOR"
    Public Const gstrPREF_FILE_COPY_DEFAULT_READONLY_OPERATOR As String = "FILE_COPY_DEFAULT_READONLY_OPERATOR"
    Public Const gstrPREF_FILE_COPY_DEFAULT_SYSTEM_OPERATOR As String = "FILE_COPY_DEFAULT_SYSTEM_OPERATOR"
    ''' <summary>
    ''' The three compared fields come in the same order three times: created date, modified date,
    ''' file size. They appear first bare, then with _OPERATOR, then with _VALUE. A loop that takes
    ''' each form in turn and each field inside it produces this block in written order.
    ''' </summary>
    Public Const gstrPREF_FILE_COPY_DEFAULT_CREATEDDATE As String = "FILE_COPY_DEFAULT_CREATEDDATE"
    Public Const gstrPREF_FILE_COPY_DEFAULT_MODIFIEDDATE As String = "FILE_COPY_DEFAULT_MODIFIEDDATE"
    Public Const gstrPREF_FILE_COPY_DEFAULT_FILESIZE As String = "FILE_COPY_DEFAULT_FILESIZE"
    Public Const gstrPREF_FILE_COPY_DEFAULT_CREATEDDATE_OPERATOR As String = "FILE_COPY_DEFAULT_CREATEDDATE_OPERATOR"
    Public Const gstrPREF_FILE_COPY_DEFAULT_MODIFIEDDATE_OPERATOR As String = "FILE_COPY_DEFAULT_MODIFIEDDATE_OPERATOR"
    Public Const gstrPREF_FILE_COPY_DEFAULT_FILESIZE_OPERATOR As String = "FILE_COPY_DEFAULT_FILESIZE_OPERATOR"
    ''' <summary>
    ''' "FILE_COPY_DEFAULT_CREATEDDATE" is a prefix of both its _OPERATOR key and this _VALUE key. A
    ''' starts-with test on the bare date key therefore returns all three settings for that field.
    ''' </summary>
    Public Const gstrPREF_FILE_COPY_DEFAULT_CREATEDDATE_VALUE As String = "FILE_COPY_DEFAULT_CREATEDDATE_VALUE"
    Public Const gstrPREF_FILE_COPY_DEFAULT_MODIFIEDDATE_VALUE As String = "FILE_COPY_DEFAULT_MODIFIEDDATE_VALUE"
    Public Const gstrPREF_FILE_COPY_DEFAULT_FILESIZE_VALUE As String = "FILE_COPY_DEFAULT_FILESIZE_VALUE"

    ''' <summary>
    ''' Folder groups have no SUBFOLDERS key, unlike the file groups. Code that walks the same field
    ''' list for files and folders finds no folder constant for it.
    ''' </summary>
    Public Const gstrPREF_FOLDER_COPY_DEFAULT_OVERWRITE As String = "FOLDER_COPY_DEFAULT_OVERWRITE"
    ''' <summary>
    ''' Each file group in this region has 22 keys and each folder group has 21. The SUBFOLDERS key
    ''' alone accounts for the difference.
    ''' </summary>
    Public Const gstrPREF_FOLDER_COPY_DEFAULT_ATTRIBUTES As String = "FOLDER_COPY_DEFAULT_ATTRIBUTES"
    Public Const gstrPREF_FOLDER_COPY_DEFAULT_ARCHIVE As String = "FOLDER_COPY_DEFAULT_ARCHIVE"
    Public Const gstrPREF_FOLDER_COPY_DEFAULT_COMPRESSED As String = "FOLDER_COPY_DEFAULT_COMPRESSED"
    Public Const gstrPREF_FOLDER_COPY_DEFAULT_HIDDEN As String = "FOLDER_COPY_DEFAULT_HIDDEN"
    Public Const gstrPREF_FOLDER_COPY_DEFAULT_READONLY As String = "FOLDER_COPY_DEFAULT_READONLY"
    Public Const gstrPREF_FOLDER_COPY_DEFAULT_SYSTEM As String = "FOLDER_COPY_DEFAULT_SYSTEM"
    Public Const gstrPREF_FOLDER_COPY_DEFAULT_ARCHIVE_OPERATOR As String = "FOLDER_COPY_DEFAULT_ARCHIVE_OPERATOR"
    Public Const gstrPREF_FOLDER_COPY_DEFAULT_COMPRESSED_OPERATOR As String = "FOLDER_COPY_DEFAULT_COMPRESSED_OPERATOR"
    Public Const gstrPREF_FOLDER_COPY_DEFAULT_HIDDEN_OPERATOR As String = "FOLDER_COPY_DEFAULT_HIDDEN_OPERATOR"
    Public Const gstrPREF_FOLDER_COPY_DEFAULT_READONLY_OPERATOR As String = "FOLDER_COPY_DEFAULT_READONLY_OPERATOR"
    Public Const gstrPREF_FOLDER_COPY_DEFAULT_SYSTEM_OPERATOR As String = "FOLDER_COPY_DEFAULT_SYSTEM_OPERATOR"
    Public Const gstrPREF_FOLDER_COPY_DEFAULT_CREATEDDATE As String = "FOLDER_COPY_DEFAULT_CREATEDDATE"
    Public Const gstrPREF_FOLDER_COPY_DEFAULT_MODIFIEDDATE As String = "FOLDER_COPY_DEFAULT_MODIFIEDDATE"
    Public Const gstrPREF_FOLDER_COPY_DEFAULT_FILESIZE As String = "FOLDER_COPY_DEFAULT_FILESIZE"
    Public Const gstrPREF_FOLDER_COPY_DEFAULT_CREATEDDATE_OPERATOR As String = "FOLDER_COPY_DEFAULT_CREATEDDATE_OPERATOR"
    Public Const gstrPREF_FOLDER_COPY_DEFAULT_MODIFIEDDATE_OPERATOR As String = "FOLDER_COPY_DEFAULT_MODIFIEDDATE_OPERATOR"
    Public Const gstrPREF_FOLDER_COPY_DEFAULT_FILESIZE_OPERATOR As String = "FOLDER_COPY_DEFAULT_FILESIZE_OPERATOR"
    Public Const gstrPREF_FOLDER_COPY_DEFAULT_CREATEDDATE_VALUE As String = "FOLDER_COPY_DEFAULT_CREATEDDATE_VALUE"
    Public Const gstrPREF_FOLDER_COPY_DEFAULT_MODIFIEDDATE_VALUE As String = "FOLDER_COPY_DEFAULT_MODIFIEDDATE_VALUE"
    Public Const gstrPREF_FOLDER_COPY_DEFAULT_FILESIZE_VALUE As String = "FOLDER_COPY_DEFAULT_FILESIZE_VALUE"

    ''' <summary>
    ''' The delete groups have RECYCLEBIN where copy, move and rename have OVERWRITE.
    ''' </summary>
    Public Const gstrPREF_FILE_DELETE_DEFAULT_SUBFOLDERS As String = "FILE_DELETE_DEFAULT_SUBFOLDERS"
    ''' <summary>
    ''' The file delete group still has 22 keys. RECYCLEBIN comes second, where the copy, move and
    ''' rename file groups have OVERWRITE, so the same position in each group does not always hold
    ''' the same field.
    ''' </summary>
    Public Const gstrPREF_FILE_DELETE_DEFAULT_RECYCLEBIN As String = "FILE_DELETE_DEFAULT_RECYCLEBIN"
    Public Const gstrPREF_FILE_DELETE_DEFAULT_ATTRIBUTES As String = "FILE_DELETE_DEFAULT_ATTRIBUTES"
    Public Const gstrPREF_FILE_DELETE_DEFAULT_ARCHIVE As String = "FILE_DELETE_DEFAULT_ARCHIVE"
    Public Const gstrPREF_FILE_DELETE_DEFAULT_COMPRESSED As String = "FILE_DELETE_DEFAULT_COMPRESSED"
    Public Const gstrPREF_FILE_DELETE_DEFAULT_HIDDEN As String = "FILE_DELETE_DEFAULT_HIDDEN"
    Public Const gstrPREF_FILE_DELETE_DEFAULT_READONLY As String = "FILE_DELETE_DEFAULT_READONLY"
    Public Const gstrPREF_FILE_DELETE_DEFAULT_SYSTEM As String = "FILE_DELETE_DEFAULT_SYSTEM"
    Public Const gstrPREF_FILE_DELETE_DEFAULT_ARCHIVE_OPERATOR As String = "FILE_DELETE_DEFAULT_ARCHIVE_OPERATOR"
    Public Const gstrPREF_FILE_DELETE_DEFAULT_COMPRESSED_OPERATOR As String = "FILE_DELETE_DEFAULT_COMPRESSED_OPERATOR"
    Public Const gstrPREF_FILE_DELETE_DEFAULT_HIDDEN_OPERATOR As String = "FILE_DELETE_DEFAULT_HIDDEN_OPERATOR"
    Public Const gstrPREF_FILE_DELETE_DEFAULT_READONLY_OPERATOR As String = "FILE_DELETE_DEFAULT_READONLY_OPERATOR"
    Public Const gstrPREF_FILE_DELETE_DEFAULT_SYSTEM_OPERATOR As String = "FILE_DELETE_DEFAULT_SYSTEM_OPERATOR"
    Public Const gstrPREF_FILE_DELETE_DEFAULT_CREATEDDATE As String = "FILE_DELETE_DEFAULT_CREATEDDATE"
    Public Const gstrPREF_FILE_DELETE_DEFAULT_MODIFIEDDATE As String = "FILE_DELETE_DEFAULT_MODIFIEDDATE"
    Public Const gstrPREF_FILE_DELETE_DEFAULT_FILESIZE As String = "FILE_DELETE_DEFAULT_FILESIZE"
    Public Const gstrPREF_FILE_DELETE_DEFAULT_CREATEDDATE_OPERATOR As String = "FILE_DELETE_DEFAULT_CREATEDDATE_OPERATOR"
    Public Const gstrPREF_FILE_DELETE_DEFAULT_MODIFIEDDATE_OPERATOR As String = "FILE_DELETE_DEFAULT_MODIFIEDDATE_OPERATOR"
    Public Const gstrPREF_FILE_DELETE_DEFAULT_FILESIZE_OPERATOR As String = "FILE_DELETE_DEFAULT_FILESIZE_OPERATOR"
    Public Const gstrPREF_FILE_DELETE_DEFAULT_CREATEDDATE_VALUE As String = "FILE_DELETE_DEFAULT_CREATEDDATE_VALUE"
    Public Const gstrPREF_FILE_DELETE_DEFAULT_MODIFIEDDATE_VALUE As String = "FILE_DELETE_DEFAULT_MODIFIEDDATE_VALUE"
    Public Const gstrPREF_FILE_DELETE_DEFAULT_FILESIZE_VALUE As String = "FILE_DELETE_DEFAULT_FILESIZE_VALUE"

    ''' <summary>
    ''' This group has neither SUBFOLDERS nor OVERWRITE, so it is the shortest of the eight file and
    ''' folder groups.
    ''' </summary>
    Public Const gstrPREF_FOLDER_DELETE_DEFAULT_RECYCLEBIN As String = "FOLDER_DELETE_DEFAULT_RECYCLEBIN"
    ''' <summary>
    ''' The folder delete group opens with RECYCLEBIN where the other folder groups open with
    ''' OVERWRITE. After that first key, all four folder groups list the same twenty fields in the
    ''' same order.
    ''' </summary>
    Public Const gstrPREF_FOLDER_DELETE_DEFAULT_ATTRIBUTES As String = "FOLDER_DELETE_DEFAULT_ATTRIBUTES"
    Public Const gstrPREF_FOLDER_DELETE_DEFAULT_ARCHIVE As String = "FOLDER_DELETE_DEFAULT_ARCHIVE"
    Public Const gstrPREF_FOLDER_DELETE_DEFAULT_COMPRESSED As String = "FOLDER_DELETE_DEFAULT_COMPRESSED"
    Public Const gstrPREF_FOLDER_DELETE_DEFAULT_HIDDEN As String = "FOLDER_DELETE_DEFAULT_HIDDEN"
    Public Const gstrPREF_FOLDER_DELETE_DEFAULT_READONLY As String = "FOLDER_DELETE_DEFAULT_READONLY"
    Public Const gstrPREF_FOLDER_DELETE_DEFAULT_SYSTEM As String = "FOLDER_DELETE_DEFAULT_SYSTEM"
    Public Const gstrPREF_FOLDER_DELETE_DEFAULT_ARCHIVE_OPERATOR As String = "FOLDER_DELETE_DEFAULT_ARCHIVE_OPERATOR"
    Public Const gstrPREF_FOLDER_DELETE_DEFAULT_COMPRESSED_OPERATOR As String = "FOLDER_DELETE_DEFAULT_COMPRESSED_OPERATOR"
    Public Const gstrPREF_FOLDER_DELETE_DEFAULT_HIDDEN_OPERATOR As String = "FOLDER_DELETE_DEFAULT_HIDDEN_OPERATOR"
    Public Const gstrPREF_FOLDER_DELETE_DEFAULT_READONLY_OPERATOR As String = "FOLDER_DELETE_DEFAULT_READONLY_OPERATOR"
    Public Const gstrPREF_FOLDER_DELETE_DEFAULT_SYSTEM_OPERATOR As String = "FOLDER_DELETE_DEFAULT_SYSTEM_OPERATOR"
    Public Const gstrPREF_FOLDER_DELETE_DEFAULT_CREATEDDATE As String = "FOLDER_DELETE_DEFAULT_CREATEDDATE"
    Public Const gstrPREF_FOLDER_DELETE_DEFAULT_MODIFIEDDATE As String = "FOLDER_DELETE_DEFAULT_MODIFIEDDATE"
    Public Const gstrPREF_FOLDER_DELETE_DEFAULT_FILESIZE As String = "FOLDER_DELETE_DEFAULT_FILESIZE"
    Public Const gstrPREF_FOLDER_DELETE_DEFAULT_CREATEDDATE_OPERATOR As String = "FOLDER_DELETE_DEFAULT_CREATEDDATE_OPERATOR"
    Public Const gstrPREF_FOLDER_DELETE_DEFAULT_MODIFIEDDATE_OPERATOR As String = "FOLDER_DELETE_DEFAULT_MODIFIEDDATE_OPERATOR"
    Public Const gstrPREF_FOLDER_DELETE_DEFAULT_FILESIZE_OPERATOR As String = "FOLDER_DELETE_DEFAULT_FILESIZE_OPERATOR"
    Public Const gstrPREF_FOLDER_DELETE_DEFAULT_CREATEDDATE_VALUE As String = "FOLDER_DELETE_DEFAULT_CREATEDDATE_VALUE"
    Public Const gstrPREF_FOLDER_DELETE_DEFAULT_MODIFIEDDATE_VALUE As String = "FOLDER_DELETE_DEFAULT_MODIFIEDDATE_VALUE"
    Public Const gstrPREF_FOLDER_DELETE_DEFAULT_FILESIZE_VALUE As String = "FOLDER_DELETE_DEFAULT_FILESIZE_VALUE"

    ''' <summary>
    ''' The file move keys repeat the file copy layout field for field. "FILE_MOVE_DEFAULT_"
    ''' replaces "FILE_COPY_DEFAULT_" and nothing else changes, so that one word is what keeps copy
    ''' and move settings apart.
    ''' </summary>
    Public Const gstrPREF_FILE_MOVE_DEFAULT_SUBFOLDERS As String = "FILE_MOVE_DEFAULT_SUBFOLDERS"
    Public Const gstrPREF_FILE_MOVE_DEFAULT_OVERWRITE As String = "FILE_MOVE_DEFAULT_OVERWRITE"
    Public Const gstrPREF_FILE_MOVE_DEFAULT_ATTRIBUTES As String = "FILE_MOVE_DEFAULT_ATTRIBUTES"
    Public Const gstrPREF_FILE_MOVE_DEFAULT_ARCHIVE As String = "FILE_MOVE_DEFAULT_ARCHIVE"
    Public Const gstrPREF_FILE_MOVE_DEFAULT_COMPRESSED As String = "FILE_MOVE_DEFAULT_COMPRESSED"
    Public Const gstrPREF_FILE_MOVE_DEFAULT_HIDDEN As String = "FILE_MOVE_DEFAULT_HIDDEN"
    Public Const gstrPREF_FILE_MOVE_DEFAULT_READONLY As String = "FILE_MOVE_DEFAULT_READONLY"
    Public Const gstrPREF_FILE_MOVE_DEFAULT_SYSTEM As String = "FILE_MOVE_DEFAULT_SYSTEM"
    Public Const gstrPREF_FILE_MOVE_DEFAULT_ARCHIVE_OPERATOR As String = "FILE_MOVE_DEFAULT_ARCHIVE_OPERATOR"
    Public Const gstrPREF_FILE_MOVE_DEFAULT_COMPRESSED_OPERATOR As String = "FILE_MOVE_DEFAULT_COMPRESSED_OPERATOR"
    Public Const gstrPREF_FILE_MOVE_DEFAULT_HIDDEN_OPERATOR As String = "FILE_MOVE_DEFAULT_HIDDEN_OPERATOR"
    Public Const gstrPREF_FILE_MOVE_DEFAULT_READONLY_OPERATOR As String = "FILE_MOVE_DEFAULT_READONLY_OPERATOR"
    Public Const gstrPREF_FILE_MOVE_DEFAULT_SYSTEM_OPERATOR As String = "FILE_MOVE_DEFAULT_SYSTEM_OPERATOR"
    Public Const gstrPREF_FILE_MOVE_DEFAULT_CREATEDDATE As String = "FILE_MOVE_DEFAULT_CREATEDDATE"
    Public Const gstrPREF_FILE_MOVE_DEFAULT_MODIFIEDDATE As String = "FILE_MOVE_DEFAULT_MODIFIEDDATE"
    Public Const gstrPREF_FILE_MOVE_DEFAULT_FILESIZE As String = "FILE_MOVE_DEFAULT_FILESIZE"
    Public Const gstrPREF_FILE_MOVE_DEFAULT_CREATEDDATE_OPERATOR As String = "FILE_MOVE_DEFAULT_CREATEDDATE_OPERATOR"
    Public Const gstrPREF_FILE_MOVE_DEFAULT_MODIFIEDDATE_OPERATOR As String = "FILE_MOVE_DEFAULT_MODIFIEDDATE_OPERATOR"
    Public Const gstrPREF_FILE_MOVE_DEFAULT_FILESIZE_OPERATOR As String = "FILE_MOVE_DEFAULT_FILESIZE_OPERATOR"
    Public Const gstrPREF_FILE_MOVE_DEFAULT_CREATEDDATE_VALUE As String = "FILE_MOVE_DEFAULT_CREATEDDATE_VALUE"
    Public Const gstrPREF_FILE_MOVE_DEFAULT_MODIFIEDDATE_VALUE As String = "FILE_MOVE_DEFAULT_MODIFIEDDATE_VALUE"
    Public Const gstrPREF_FILE_MOVE_DEFAULT_FILESIZE_VALUE As String = "FILE_MOVE_DEFAULT_FILESIZE_VALUE"

    ''' <summary>
    ''' The folder move keys match folder copy key for key, with MOVE in place of COPY. The first
    ''' key is OVERWRITE, as in folder copy.
    ''' </summary>
    Public Const gstrPREF_FOLDER_MOVE_DEFAULT_OVERWRITE As String = "FOLDER_MOVE_DEFAULT_OVERWRITE"
    Public Const gstrPREF_FOLDER_MOVE_DEFAULT_ATTRIBUTES As String = "FOLDER_MOVE_DEFAULT_ATTRIBUTES"
    Public Const gstrPREF_FOLDER_MOVE_DEFAULT_ARCHIVE As String = "FOLDER_MOVE_DEFAULT_ARCHIVE"
    Public Const gstrPREF_FOLDER_MOVE_DEFAULT_COMPRESSED As String = "FOLDER_MOVE_DEFAULT_COMPRESSED"
    Public Const gstrPREF_FOLDER_MOVE_DEFAULT_HIDDEN As String = "FOLDER_MOVE_DEFAULT_HIDDEN"
    Public Const gstrPREF_FOLDER_MOVE_DEFAULT_READONLY As String = "FOLDER_MOVE_DEFAULT_READONLY"
    Public Const gstrPREF_FOLDER_MOVE_DEFAULT_SYSTEM As String = "FOLDER_MOVE_DEFAULT_SYSTEM"
    Public Const gstrPREF_FOLDER_MOVE_DEFAULT_ARCHIVE_OPERATOR As String = "FOLDER_MOVE_DEFAULT_ARCHIVE_OPERATOR"
    Public Const gstrPREF_FOLDER_MOVE_DEFAULT_COMPRESSED_OPERATOR As String = "FOLDER_MOVE_DEFAULT_COMPRESSED_OPERATOR"
    Public Const gstrPREF_FOLDER_MOVE_DEFAULT_HIDDEN_OPERATOR As String = "FOLDER_MOVE_DEFAULT_HIDDEN_OPERATOR"
    Public Const gstrPREF_FOLDER_MOVE_DEFAULT_READONLY_OPERATOR As String = "FOLDER_MOVE_DEFAULT_READONLY_OPERATOR"
    Public Const gstrPREF_FOLDER_MOVE_DEFAULT_SYSTEM_OPERATOR As String = "FOLDER_MOVE_DEFAULT_SYSTEM_OPERATOR"
    Public Const gstrPREF_FOLDER_MOVE_DEFAULT_CREATEDDATE As String = "FOLDER_MOVE_DEFAULT_CREATEDDATE"
    Public Const gstrPREF_FOLDER_MOVE_DEFAULT_MODIFIEDDATE As String = "FOLDER_MOVE_DEFAULT_MODIFIEDDATE"
    Public Const gstrPREF_FOLDER_MOVE_DEFAULT_FILESIZE As String = "FOLDER_MOVE_DEFAULT_FILESIZE"
    Public Const gstrPREF_FOLDER_MOVE_DEFAULT_CREATEDDATE_OPERATOR As String = "FOLDER_MOVE_DEFAULT_CREATEDDATE_OPERATOR"
    Public Const gstrPREF_FOLDER_MOVE_DEFAULT_MODIFIEDDATE_OPERATOR As String = "FOLDER_MOVE_DEFAULT_MODIFIEDDATE_OPERATOR"
    Public Const gstrPREF_FOLDER_MOVE_DEFAULT_FILESIZE_OPERATOR As String = "FOLDER_MOVE_DEFAULT_FILESIZE_OPERATOR"
    Public Const gstrPREF_FOLDER_MOVE_DEFAULT_CREATEDDATE_VALUE As String = "FOLDER_MOVE_DEFAULT_CREATEDDATE_VALUE"
    Public Const gstrPREF_FOLDER_MOVE_DEFAULT_MODIFIEDDATE_VALUE As String = "FOLDER_MOVE_DEFAULT_MODIFIEDDATE_VALUE"
    Public Const gstrPREF_FOLDER_MOVE_DEFAULT_FILESIZE_VALUE As String = "FOLDER_MOVE_DEFAULT_FILESIZE_VALUE"

    ''' <summary>
    ''' The rename groups use the same fields as copy and move, including OVERWRITE and, for files,
    ''' SUBFOLDERS. Any file or folder key can be formed by putting RENAME, COPY, MOVE or DELETE
    ''' between the object word and "_DEFAULT_", as long as the field exists in that group.
    ''' </summary>
    Public Const gstrPREF_FILE_RENAME_DEFAULT_SUBFOLDERS As String = "FILE_RENAME_DEFAULT_SUBFOLDERS"
    Public Const gstrPREF_FILE_RENAME_DEFAULT_OVERWRITE As String = "FILE_RENAME_DEFAULT_OVERWRITE"
    Public Const gstrPREF_FILE_RENAME_DEFAULT_ATTRIBUTES As String = "FILE_RENAME_DEFAULT_ATTRIBUTES"
    Public Const gstrPREF_FILE_RENAME_DEFAULT_ARCHIVE As String = "FILE_RENAME_DEFAULT_ARCHIVE"
    Public Const gstrPREF_FILE_RENAME_DEFAULT_COMPRESSED As String = "FILE_RENAME_DEFAULT_COMPRESSED"
    Public Const gstrPREF_FILE_RENAME_DEFAULT_HIDDEN As String = "FILE_RENAME_DEFAULT_HIDDEN"
    Public Const gstrPREF_FILE_RENAME_DEFAULT_READONLY As String = "FILE_RENAME_DEFAULT_READONLY"
    Public Const gstrPREF_FILE_RENAME_DEFAULT_SYSTEM As String = "FILE_RENAME_DEFAULT_SYSTEM"
    Public Const gstrPREF_FILE_RENAME_DEFAULT_ARCHIVE_OPERATOR As String = "FILE_RENAME_DEFAULT_ARCHIVE_OPERATOR"
    Public Const gstrPREF_FILE_RENAME_DEFAULT_COMPRESSED_OPERATOR As String = "FILE_RENAME_DEFAULT_COMPRESSED_OPERATOR"
    Public Const gstrPREF_FILE_RENAME_DEFAULT_HIDDEN_OPERATOR As String = "FILE_RENAME_DEFAULT_HIDDEN_OPERATOR"
    Public Const gstrPREF_FILE_RENAME_DEFAULT_READONLY_OPERATOR As String = "FILE_RENAME_DEFAULT_READONLY_OPERATOR"
    Public Const gstrPREF_FILE_RENAME_DEFAULT_SYSTEM_OPERATOR As String = "FILE_RENAME_DEFAULT_SYSTEM_OPERATOR"
    Public Const gstrPREF_FILE_RENAME_DEFAULT_CREATEDDATE As String = "FILE_RENAME_DEFAULT_CREATEDDATE"
    Public Const gstrPREF_FILE_RENAME_DEFAULT_MODIFIEDDATE As String = "FILE_RENAME_DEFAULT_MODIFIEDDATE"
    Public Const gstrPREF_FILE_RENAME_DEFAULT_FILESIZE As String = "FILE_RENAME_DEFAULT_FILESIZE"
    Public Const gstrPREF_FILE_RENAME_DEFAULT_CREATEDDATE_OPERATOR As String = "FILE_RENAME_DEFAULT_CREATEDDATE_OPERATOR"
    Public Const gstrPREF_FILE_RENAME_DEFAULT_MODIFIEDDATE_OPERATOR As String = "FILE_RENAME_DEFAULT_MODIFIEDDATE_OPERATOR"
    Public Const gstrPREF_FILE_RENAME_DEFAULT_FILESIZE_OPERATOR As String = "FILE_RENAME_DEFAULT_FILESIZE_OPERATOR"
    Public Const gstrPREF_FILE_RENAME_DEFAULT_CREATEDDATE_VALUE As String = "FILE_RENAME_DEFAULT_CREATEDDATE_VALUE"
    Public Const gstrPREF_FILE_RENAME_DEFAULT_MODIFIEDDATE_VALUE As String = "FILE_RENAME_DEFAULT_MODIFIEDDATE_VALUE"
    Public Const gstrPREF_FILE_RENAME_DEFAULT_FILESIZE_VALUE As String = "FILE_RENAME_DEFAULT_FILESIZE_VALUE"

    Public Const gstrPREF_FOLDER_RENAME_DEFAULT_OVERWRITE As String = "FOLDER_RENAME_DEFAULT_OVERWRITE"
    Public Const gstrPREF_FOLDER_RENAME_DEFAULT_ATTRIBUTES As String = "FOLDER_RENAME_DEFAULT_ATTRIBUTES"
    Public Const gstrPREF_FOLDER_RENAME_DEFAULT_ARCHIVE As String = "FOLDER_RENAME_DEFAULT_ARCHIVE"
    Public Const gstrPREF_FOLDER_RENAME_DEFAULT_COMPRESSED As String = "FOLDER_RENAME_DEFAULT_COMPRESSED"
    Public Const gstrPREF_FOLDER_RENAME_DEFAULT_HIDDEN As String = "FOLDER_RENAME_DEFAULT_HIDDEN"
    Public Const gstrPREF_FOLDER_RENAME_DEFAULT_READONLY As String = "FOLDER_RENAME_DEFAULT_READONLY"
    Public Const gstrPREF_FOLDER_RENAME_DEFAULT_SYSTEM As String = "FOLDER_RENAME_DEFAULT_SYSTEM"
    Public Const gstrPREF_FOLDER_RENAME_DEFAULT_ARCHIVE_OPERATOR As String = "FOLDER_RENAME_DEFAULT_ARCHIVE_OPERATOR"
    Public Const gstrPREF_FOLDER_RENAME_DEFAULT_COMPRESSED_OPERATOR As String = "FOLDER_RENAME_DEFAULT_COMPRESSED_OPERATOR"
    Public Const gstrPREF_FOLDER_RENAME_DEFAULT_HIDDEN_OPERATOR As String = "FOLDER_RENAME_DEFAULT_HIDDEN_OPERATOR"
    Public Const gstrPREF_FOLDER_RENAME_DEFAULT_READONLY_OPERATOR As String = "FOLDER_RENAME_DEFAULT_READONLY_OPERATOR"
    Public Const gstrPREF_FOLDER_RENAME_DEFAULT_SYSTEM_OPERATOR As String = "FOLDER_RENAME_DEFAULT_SYSTEM_OPERATOR"
    Public Const gstrPREF_FOLDER_RENAME_DEFAULT_CREATEDDATE As String = "FOLDER_RENAME_DEFAULT_CREATEDDATE"
    Public Const gstrPREF_FOLDER_RENAME_DEFAULT_MODIFIEDDATE As String = "FOLDER_RENAME_DEFAULT_MODIFIEDDATE"
    Public Const gstrPREF_FOLDER_RENAME_DEFAULT_FILESIZE As String = "FOLDER_RENAME_DEFAULT_FILESIZE"
    Public Const gstrPREF_FOLDER_RENAME_DEFAULT_CREATEDDATE_OPERATOR As String = "FOLDER_RENAME_DEFAULT_CREATEDDATE_OPERATOR"
    Public Const gstrPREF_FOLDER_RENAME_DEFAULT_MODIFIEDDATE_OPERATOR As String = "FOLDER_RENAME_DEFAULT_MODIFIEDDATE_OPERATOR"
    Public Const gstrPREF_FOLDER_RENAME_DEFAULT_FILESIZE_OPERATOR As String = "FOLDER_RENAME_DEFAULT_FILESIZE_OPERATOR"
    Public Const gstrPREF_FOLDER_RENAME_DEFAULT_CREATEDDATE_VALUE As String = "FOLDER_RENAME_DEFAULT_CREATEDDATE_VALUE"
    Public Const gstrPREF_FOLDER_RENAME_DEFAULT_MODIFIEDDATE_VALUE As String = "FOLDER_RENAME_DEFAULT_MODIFIEDDATE_VALUE"
    ''' <summary>
    ''' This is the last of 172 keys in the eight groups: four file groups of 22 and four folder
    ''' groups of 21.
    ''' </summary>
    Public Const gstrPREF_FOLDER_RENAME_DEFAULT_FILESIZE_VALUE As String = "FOLDER_RENAME_DEFAULT_FILESIZE_VALUE"

#End Region

#Region "Field Names for the Preferences"
    'These constants are used only to display the text for the preferences
    'These include the labels for the fields in the grid under preferences
    Public Const gstrPREF_FIELDNAME_FILE_ACTION_DEFAULT_PATH As String = "File Action Default Path: "

    ''' <summary>
    ''' Each label here pairs with the key of the same suffix in the file and folder groups above,
    ''' group for group, and follows the same missing fields. Every label ends with ": ", so a value
    ''' appended straight after it reads, for example, "File Copy Default Overwrite: True". A key
    ''' added to a group above has no label here until one is added alongside it.
    ''' </summary>
    Public Const gstrPREF_FIELDNAME_FILE_COPY_DEFAULT_SUBFOLDERS As String = "File Copy Default Subfolders: "
    ''' <summary>
    ''' The label is not the key. "FILE_COPY_DEFAULT_OVERWRITE" names the stored value, while "File
    ''' Copy Default Overwrite: " is only its display text, so a stored value has to be looked up by
    ''' the key.
    ''' </summary>
    Public Const gstrPREF_FIELDNAME_FILE_COPY_DEFAULT_OVERWRITE As String = "File Copy Default Overwrite: "
    Public Const gstrPREF_FIELDNAME_FILE_COPY_DEFAULT_ATTRIBUTES As String = "File Copy Default Attributes: "
    Public Const gstrPREF_FIELDNAME_FILE_COPY_DEFAULT_ARCHIVE As String = "File Copy Default Archive: "
    Public Const gstrPREF_FIELDNAME_FILE_COPY_DEFAULT_COMPRESSED As String = "File Copy Default Compressed: "
    Public Const gstrPREF_FIELDNAME_FILE_COPY_DEFAULT_HIDDEN As String = "File Copy Default Hidden: "
    ''' <summary>
    ''' A label cannot be made from its key by splitting on underscores and changing case.
    ''' "READONLY" shows as "Read-only", "CREATEDDATE" as "Created Date" and "FILESIZE" as "File
    ''' Size", so FILE_COPY_DEFAULT_READONLY becomes "File Copy Default Read-only: ".
    ''' </summary>
    Public Const gstrPREF_FIELDNAME_FILE_COPY_DEFAULT_READONLY As String = "File Copy Default Read-only: "
    Public Const gstrPREF_FIELDNAME_FILE_COPY_DEFAULT_SYSTEM As String = "File Copy Default System: "
    Public Const gstrPREF_FIELDNAME_FILE_COPY_DEFAULT_ARCHIVE_OPERATOR As String = "File Copy Default Archive Operator: "
    Public Const gstrPREF_FIELDNAME_FILE_COPY_DEFAULT_COMPRESSED_OPERATOR As String = "File Copy Default Compressed Operator: "
    Public Const gstrPREF_FIELDNAME_FILE_COPY_DEFAULT_HIDDEN_OPERATOR As String = "File Copy Default Hidden Operator: "
    Public Const gstrPREF_FIELDNAME_FILE_COPY_DEFAULT_READONLY_OPERATOR As String = "File Copy Default Read-only Operator: "
    Public Const gstrPREF_FIELDNAME_FILE_COPY_DEFAULT_SYSTEM_OPERATOR As String = "File Copy Default System Operator: "
    Public Const gstrPREF_FIELDNAME_FILE_COPY_DEFAULT_CREATEDDATE As String = "File Copy Default Created Date: "
    Public Const gstrPREF_FIELDNAME_FILE_COPY_DEFAULT_MODIFIEDDATE As String = "File Copy Default Modified Date: "
    Public Const gstrPREF_FIELDNAME_FILE_COPY_DEFAULT_FILESIZE As String = "File Copy Default File Size: "
    Public Const gstrPREF_FIELDNAME_FILE_COPY_DEFAULT_CREATEDDATE_OPERATOR As String = "File Copy Default Created Date Operator: "
    Public Const gstrPREF_FIELDNAME_FILE_COPY_DEFAULT_MODIFIEDDATE_OPERATOR As String = "File Copy Default Modified Date Operator: "
    Public Const gstrPREF_FIELDNAME_FILE_COPY_DEFAULT_FILESIZE_OPERATOR As String = "File Copy Default File Size Operator: "
    Public Const gstrPREF_FIELDNAME_FILE_COPY_DEFAULT_CREATEDDATE_VALUE As String = "File Copy Default Created Date Value: "
    Public Const gstrPREF_FIELDNAME_FILE_COPY_DEFAULT_MODIFIEDDATE_VALUE As String = "File Copy Default Modified Date Value: "
    Public Const gstrPREF_FIELDNAME_FILE_COPY_DEFAULT_FILESIZE_VALUE As String = "File Copy Default File Size Value: "

    ''' <summary>
    ''' The folder copy labels start at Overwrite, as the folder copy keys do. A label list walked
    ''' alongside the key list stays in step only while both skip the same field.
    ''' </summary>
    Public Const gstrPREF_FIELDNAME_FOLDER_COPY_DEFAULT_OVERWRITE As String = "Folder Copy Default Overwrite: "
    Public Const gstrPREF_FIELDNAME_FOLDER_COPY_DEFAULT_ATTRIBUTES As String = "Folder Copy Default Attributes: "
    Public Const gstrPREF_FIELDNAME_FOLDER_COPY_DEFAULT_ARCHIVE As String = "Folder Copy Default Archive: "
    Public Const gstrPREF_FIELDNAME_FOLDER_COPY_DEFAULT_COMPRESSED As String = "Folder Copy Default Compressed: "
    Public Const gstrPREF_FIELDNAME_FOLDER_COPY_DEFAULT_HIDDEN As String = "Folder Copy Default Hidden: "
    Public Const gstrPREF_FIELDNAME_FOLDER_COPY_DEFAULT_READONLY As String = "Folder Copy Default Read-only: "
    Public Const gstrPREF_FIELDNAME_FOLDER_COPY_DEFAULT_SYSTEM As String = "Folder Copy Default System: "
    Public Const gstrPREF_FIELDNAME_FOLDER_COPY_DEFAULT_ARCHIVE_OPERATOR As String = "Folder Copy Default Archive Operator: "
    Public Const gstrPREF_FIELDNAME_FOLDER_COPY_DEFAULT_COMPRESSED_OPERATOR As String = "Folder Copy Default Compressed Operator: "
    Public Const gstrPREF_FIELDNAME_FOLDER_COPY_DEFAULT_HIDDEN_OPERATOR As String = "Folder Copy Default Hidden Operator: "
    Public Const gstrPREF_FIELDNAME_FOLDER_COPY_DEFAULT_READONLY_OPERATOR As String = "Folder Copy Default Read-only Operator: "
    Public Const gstrPREF_FIELDNAME_FOLDER_COPY_DEFAULT_SYSTEM_OPERATOR As String = "Folder Copy Default System Operator: "
    Public Const gstrPREF_FIELDNAME_FOLDER_COPY_DEFAULT_CREATEDDATE As String = "Folder Copy Default Created Date: "
    Public Const gstrPREF_FIELDNAME_FOLDER_COPY_DEFAULT_MODIFIEDDATE As String = "Folder Copy Default Modified Date: "
    Public Const gstrPREF_FIELDNAME_FOLDER_COPY_DEFAULT_FILESIZE As String = "Folder Copy Default File Size: "
    Public Const gstrPREF_FIELDNAME_FOLDER_COPY_DEFAULT_CREATEDDATE_OPERATOR As String = "Folder Copy Default Created Date Operator: "
    Public Const gstrPREF_FIELDNAME_FOLDER_COPY_DEFAULT_MODIFIEDDATE_OPERATOR As String = "Folder Copy Default Modified Date Operator: "
    Public Const gstrPREF_FIELDNAME_FOLDER_COPY_DEFAULT_FILESIZE_OPERATOR As String = "Folder Copy Default File Size Operator: "
    Public Const gstrPREF_FIELDNAME_FOLDER_COPY_DEFAULT_CREATEDDATE_VALUE As String = "Folder Copy Default Created Date Value: "
    Public Const gstrPREF_FIELDNAME_FOLDER_COPY_DEFAULT_MODIFIEDDATE_VALUE As String = "Folder Copy Default Modified Date Value: "
    Public Const gstrPREF_FIELDNAME_FOLDER_COPY_DEFAULT_FILESIZE_VALUE As String = "Folder Copy Default File Size Value: "

    Public Const gstrPREF_FIELDNAME_FILE_DELETE_DEFAULT_SUBFOLDERS As String = "File Delete Default Subfolders: "
    ''' <summary>
    ''' "Recyclebin" is written as one word with only its first letter capitalised, unlike "Created
    ''' Date" or "File Size", which split the key's words.
    ''' </summary>
    Public Const gstrPREF_FIELDNAME_FILE_DELETE_DEFAULT_RECYCLEBIN As String = "File Delete Default Recyclebin: "
    Public Const gstrPREF_FIELDNAME_FILE_DELETE_DEFAULT_ATTRIBUTES As String = "File Delete Default Attributes: "
    Public Const gstrPREF_FIELDNAME_FILE_DELETE_DEFAULT_ARCHIVE As String = "File Delete Default Archive: "
    Public Const gstrPREF_FIELDNAME_FILE_DELETE_DEFAULT_COMPRESSED As String = "File Delete Default Compressed: "
    Public Const gstrPREF_FIELDNAME_FILE_DELETE_DEFAULT_HIDDEN As String = "File Delete Default Hidden: "
    Public Const gstrPREF_FIELDNAME_FILE_DELETE_DEFAULT_READONLY As String = "File Delete Default Read-only: "
    Public Const gstrPREF_FIELDNAME_FILE_DELETE_DEFAULT_SYSTEM As String = "File Delete Default System: "
    Public Const gstrPREF_FIELDNAME_FILE_DELETE_DEFAULT_ARCHIVE_OPERATOR As String = "File Delete Default Archive Operator: "
    Public Const gstrPREF_FIELDNAME_FILE_DELETE_DEFAULT_COMPRESSED_OPERATOR As String = "File Delete Default Compressed Operator: "
    Public Const gstrPREF_FIELDNAME_FILE_DELETE_DEFAULT_HIDDEN_OPERATOR As String = "File Delete Default Hidden Operator: "
    Public Const gstrPREF_FIELDNAME_FILE_DELETE_DEFAULT_READONLY_OPERATOR As String = "File Delete Default Read-only Operator: "
    Public Const gstrPREF_FIELDNAME_FILE_DELETE_DEFAULT_SYSTEM_OPERATOR As String = "File Delete Default System Operator: "
    Public Const gstrPREF_FIELDNAME_FILE_DELETE_DEFAULT_CREATEDDATE As String = "File Delete Default Created Date: "
    Public Const gstrPREF_FIELDNAME_FILE_DELETE_DEFAULT_MODIFIEDDATE As String = "File Delete Default Modified Date: "
    Public Const gstrPREF_FIELDNAME_FILE_DELETE_DEFAULT_FILESIZE As String = "File Delete Default File Size: "
    Public Const gstrPREF_FIELDNAME_FILE_DELETE_DEFAULT_CREATEDDATE_OPERATOR As String = "File Delete Default Created Date Operator: "
    Public Const gstrPREF_FIELDNAME_FILE_DELETE_DEFAULT_MODIFIEDDATE_OPERATOR As String = "File Delete Default Modified Date Operator: "
    Public Const gstrPREF_FIELDNAME_FILE_DELETE_DEFAULT_FILESIZE_OPERATOR As String = "File Delete Default File Size Operator: "
    Public Const gstrPREF_FIELDNAME_FILE_DELETE_DEFAULT_CREATEDDATE_VALUE As String = "File Delete Default Created Date Value: "
    Public Const gstrPREF_FIELDNAME_FILE_DELETE_DEFAULT_MODIFIEDDATE_VALUE As String = "File Delete Default Modified Date Value: "
    Public Const gstrPREF_FIELDNAME_FILE_DELETE_DEFAULT_FILESIZE_VALUE As String = "File Delete Default File Size Value: "

    ''' <summary>
    ''' Like their keys, the folder delete labels open with Recyclebin and have no Overwrite or
    ''' Subfolders label.
    ''' </summary>
    Public Const gstrPREF_FIELDNAME_FOLDER_DELETE_DEFAULT_RECYCLEBIN As String = "Folder Delete Default Recyclebin: "
    Public Const gstrPREF_FIELDNAME_FOLDER_DELETE_DEFAULT_ATTRIBUTES As String = "Folder Delete Default Attributes: "
    Public Const gstrPREF_FIELDNAME_FOLDER_DELETE_DEFAULT_ARCHIVE As String = "Folder Delete Default Archive: "
    Public Const gstrPREF_FIELDNAME_FOLDER_DELETE_DEFAULT_COMPRESSED As String = "Folder Delete Default Compressed: "
    Public Const gstrPREF_FIELDNAME_FOLDER_DELETE_DEFAULT_HIDDEN As String = "Folder Delete Default Hidden: "
    Public Const gstrPREF_FIELDNAME_FOLDER_DELETE_DEFAULT_READONLY As String = "Folder Delete Default Read-only: "
    Public Const gstrPREF_FIELDNAME_FOLDER_DELETE_DEFAULT_SYSTEM As String = "Folder Delete Default System: "
    Public Const gstrPREF_FIELDNAME_FOLDER_DELETE_DEFAULT_ARCHIVE_OPERATOR As String = "Folder Delete Default Archive Operator: "
    Public Const gstrPREF_FIELDNAME_FOLDER_DELETE_DEFAULT_COMPRESSED_OPERATOR As String = "Folder Delete Default Compressed Operator: "
    Public Const gstrPREF_FIELDNAME_FOLDER_DELETE_DEFAULT_HIDDEN_OPERATOR As String = "Folder Delete Default Hidden Operator: "
    Public Const gstrPREF_FIELDNAME_FOLDER_DELETE_DEFAULT_READONLY_OPERATOR As String = "Folder Delete Default Read-only Operator: "
    Public Const gstrPREF_FIELDNAME_FOLDER_DELETE_DEFAULT_SYSTEM_OPERATOR As String = "Folder Delete Default System Operator: "
    Public Const gstrPREF_FIELDNAME_FOLDER_DELETE_DEFAULT_CREATEDDATE As String = "Folder Delete Default Created Date: "
    Public Const gstrPREF_FIELDNAME_FOLDER_DELETE_DEFAULT_MODIFIEDDATE As String = "Folder Delete Default Modified Date: "
    Public Const gstrPREF_FIELDNAME_FOLDER_DELETE_DEFAULT_FILESIZE As String = "Folder Delete Default File Size: "
    Public Const gstrPREF_FIELDNAME_FOLDER_DELETE_DEFAULT_CREATEDDATE_OPERATOR As String = "Folder Delete Default Created Date Operator: "
    Public Const gstrPREF_FIELDNAME_FOLDER_DELETE_DEFAULT_MODIFIEDDATE_OPERATOR As String = "Folder Delete Default Modified Date Operator: "
    Public Const gstrPREF_FIELDNAME_FOLDER_DELETE_DEFAULT_FILESIZE_OPERATOR As String = "Folder Delete Default File Size Operator: "
    Public Const gstrPREF_FIELDNAME_FOLDER_DELETE_DEFAULT_CREATEDDATE_VALUE As String = "Folder Delete Default Created Date Value: "
    Public Const gstrPREF_FIELDNAME_FOLDER_DELETE_DEFAULT_MODIFIEDDATE_VALUE As String = "Folder Delete Default Modified Date Value: "
    Public Const gstrPREF_FIELDNAME_FOLDER_DELETE_DEFAULT_FILESIZE_VALUE As String = "Folder Delete Default File Size Value: "

    Public Const gstrPREF_FIELDNAME_FILE_MOVE_DEFAULT_SUBFOLDERS As String = "File Move Default Subfolders: "
    ''' <summary>
    ''' The move labels differ from the copy labels only in the second word, "Move" for "Copy".
    ''' Every label in these groups begins with "File" or "Folder" followed by the action word.
    ''' </summary>
    Public Const gstrPREF_FIELDNAME_FILE_MOVE_DEFAULT_OVERWRITE As String = "File Move Default Overwrite: "
    Public Const gstrPREF_FIELDNAME_FILE_MOVE_DEFAULT_ATTRIBUTES As String = "File Move Default Attributes: "
    Public Const gstrPREF_FIELDNAME_FILE_MOVE_DEFAULT_ARCHIVE As String = "File Move Default Archive: "
    Public Const gstrPREF_FIELDNAME_FILE_MOVE_DEFAULT_COMPRESSED As String = "File Move Default Compressed: "
    Public Const gstrPREF_FIELDNAME_FILE_MOVE_DEFAULT_HIDDEN As String = "File Move Default Hidden: "
    Public Const gstrPREF_FIELDNAME_FILE_MOVE_DEFAULT_READONLY As String = "File Move Default Read-only: "
    Public Const gstrPREF_FIELDNAME_FILE_MOVE_DEFAULT_SYSTEM As String = "File Move Default System: "
    Public Const gstrPREF_FIELDNAME_FILE_MOVE_DEFAULT_ARCHIVE_OPERATOR As String = "File Move Default Archive Operator: "
    Public Const gstrPREF_FIELDNAME_FILE_MOVE_DEFAULT_COMPRESSED_OPERATOR As String = "File Move Default Compressed Operator: "
    Public Const gstrPREF_FIELDNAME_FILE_MOVE_DEFAULT_HIDDEN_OPERATOR As String = "File Move Default Hidden Operator: "
    Public Const gstrPREF_FIELDNAME_FILE_MOVE_DEFAULT_READONLY_OPERATOR As String = "File Move Default Read-only Operator: "
    Public Const gstrPREF_FIELDNAME_FILE_MOVE_DEFAULT_SYSTEM_OPERATOR As String = "File Move Default System Operator: "
    Public Const gstrPREF_FIELDNAME_FILE_MOVE_DEFAULT_CREATEDDATE As String = "File Move Default Created Date: "
    Public Const gstrPREF_FIELDNAME_FILE_MOVE_DEFAULT_MODIFIEDDATE As String = "File Move Default Modified Date: "
    Public Const gstrPREF_FIELDNAME_FILE_MOVE_DEFAULT_FILESIZE As String = "File Move Default File Size: "
    Public Const gstrPREF_FIELDNAME_FILE_MOVE_DEFAULT_CREATEDDATE_OPERATOR As String = "File Move Default Created Date Operator: "
    Public Const gstrPREF_FIELDNAME_FILE_MOVE_DEFAULT_MODIFIEDDATE_OPERATOR As String = "File Move Default Modified Date Operator: "
    Public Const gstrPREF_FIELDNAME_FILE_MOVE_DEFAULT_FILESIZE_OPERATOR As String = "File Move Default File Size Operator: "
    Public Const gstrPREF_FIELDNAME_FILE_MOVE_DEFAULT_CREATEDDATE_VALUE As String = "File Move Default Created Date Value: "
    Public Const gstrPREF_FIELDNAME_FILE_MOVE_DEFAULT_MODIFIEDDATE_VALUE As String = "File Move Default Modified Date Value: "
    Public Const gstrPREF_FIELDNAME_FILE_MOVE_DEFAULT_FILESIZE_VALUE As String = "File Move Default File Size Value: "

    Public Const gstrPREF_FIELDNAME_FOLDER_MOVE_DEFAULT_OVERWRITE As String = "Folder Move Default Overwrite: "
    Public Const gstrPREF_FIELDNAME_FOLDER_MOVE_DEFAULT_ATTRIBUTES As String = "Folder Move Default Attributes: "
    Public Const gstrPREF_FIELDNAME_FOLDER_MOVE_DEFAULT_ARCHIVE As String = "Folder Move Default Archive: "
    Public Const gstrPREF_FIELDNAME_FOLDER_MOVE_DEFAULT_COMPRESSED As String = "Folder Move Default Compressed: "
    Public Const gstrPREF_FIELDNAME_FOLDER_MOVE_DEFAULT_HIDDEN As String = "Folder Move Default Hidden: "
    Public Const gstrPREF_FIELDNAME_FOLDER_MOVE_DEFAULT_READONLY As String = "Folder Move Default Read-only: "
    Public Const gstrPREF_FIELDNAME_FOLDER_MOVE_DEFAULT_SYSTEM As String = "Folder Move Default System: "
    Public Const gstrPREF_FIELDNAME_FOLDER_MOVE_DEFAULT_ARCHIVE_OPERATOR As String = "Folder Move Default Archive Operator: "
    Public Const gstrPREF_FIELDNAME_FOLDER_MOVE_DEFAULT_COMPRESSED_OPERATOR As String = "Folder Move Default Compressed Operator: "
    Public Const gstrPREF_FIELDNAME_FOLDER_MOVE_DEFAULT_HIDDEN_OPERATOR As String = "Folder Move Default Hidden Operator: "
    Public Const gstrPREF_FIELDNAME_FOLDER_MOVE_DEFAULT_READONLY_OPERATOR As String = "Folder Move Default Read-only Operator: "
    Public Const gstrPREF_FIELDNAME_FOLDER_MOVE_DEFAULT_SYSTEM_OPERATOR As String = "Folder Move Default System Operator: "
    Public Const gstrPREF_FIELDNAME_FOLDER_MOVE_DEFAULT_CREATEDDATE As String = "Folder Move Default Created Date: "
    Public Const gstrPREF_FIELDNAME_FOLDER_MOVE_DEFAULT_MODIFIEDDATE As String = "Folder Move Default Modified Date: "
    Public Const gstrPREF_FIELDNAME_FOLDER_MOVE_DEFAULT_FILESIZE As String = "Folder Move Default File Size: "
    Public Const gstrPREF_FIELDNAME_FOLDER_MOVE_DEFAULT_CREATEDDATE_OPERATOR As String = "Folder Move Default Created Date Operator: "
    Public Const gstrPREF_FIELDNAME_FOLDER_MOVE_DEFAULT_MODIFIEDDATE_OPERATOR As String = "Folder Move Default Modified Date Operator: "
    Public Const gstrPREF_FIELDNAME_FOLDER_MOVE_DEFAULT_FILESIZE_OPERATOR As String = "Folder Move Default File Size Operator: "
    Public Const gstrPREF_FIELDNAME_FOLDER_MOVE_DEFAULT_CREATEDDATE_VALUE As String = "Folder Move Default Created Date Value: "
    Public Const gstrPREF_FIELDNAME_FOLDER_MOVE_DEFAULT_MODIFIEDDATE_VALUE As String = "Folder Move Default Modified Date Value: "
    Public Const gstrPREF_FIELDNAME_FOLDER_MOVE_DEFAULT_FILESIZE_VALUE As String = "Folder Move Default File Size Value: "

    Public Const gstrPREF_FIELDNAME_FILE_RENAME_DEFAULT_SUBFOLDERS As String = "File Rename Default Subfolders: "
    Public Const gstrPREF_FIELDNAME_FILE_RENAME_DEFAULT_OVERWRITE As String = "File Rename Default Overwrite: "
    Public Const gstrPREF_FIELDNAME_FILE_RENAME_DEFAULT_ATTRIBUTES As String = "File Rename Default Attributes: "
    Public Const gstrPREF_FIELDNAME_FILE_RENAME_DEFAULT_ARCHIVE As String = "File Rename Default Archive: "
    Public Const gstrPREF_FIELDNAME_FILE_RENAME_DEFAULT_COMPRESSED As String = "File Rename Default Compressed: "
    Public Const gstrPREF_FIELDNAME_FILE_RENAME_DEFAULT_HIDDEN As String = "File Rename Default Hidden: "
    Public Const gstrPREF_FIELDNAME_FILE_RENAME_DEFAULT_READONLY As String = "File Rename Default Read-only: "
    Public Const gstrPREF_FIELDNAME_FILE_RENAME_DEFAULT_SYSTEM As String = "File Rename Default System: "
    Public Const gstrPREF_FIELDNAME_FILE_RENAME_DEFAULT_ARCHIVE_OPERATOR As String = "File Rename Default Archive Operator: "
    Public Const gstrPREF_FIELDNAME_FILE_RENAME_DEFAULT_COMPRESSED_OPERATOR As String = "File Rename Default Compressed Operator: "
    Public Const gstrPREF_FIELDNAME_FILE_RENAME_DEFAULT_HIDDEN_OPERATOR As String = "File Rename Default Hidden Operator: "
    Public Const gstrPREF_FIELDNAME_FILE_RENAME_DEFAULT_READONLY_OPERATOR As String = "File Rename Default Read-only Operator: "
    Public Const gstrPREF_FIELDNAME_FILE_RENAME_DEFAULT_SYSTEM_OPERATOR As String = "File Rename Default System Operator: "
    Public Const gstrPREF_FIELDNAME_FILE_RENAME_DEFAULT_CREATEDDATE As String = "File Rename Default Created Date: "
    Public Const gstrPREF_FIELDNAME_FILE_RENAME_DEFAULT_MODIFIEDDATE As String = "File Rename Default Modified Date: "
    Public Const gstrPREF_FIELDNAME_FILE_RENAME_DEFAULT_FILESIZE As String = "File Rename Default File Size: "
    Public Const gstrPREF_FIELDNAME_FILE_RENAME_DEFAULT_CREATEDDATE_OPERATOR As String = "File Rename Default Created Date Operator: "
    Public Const gstrPREF_FIELDNAME_FILE_RENAME_DEFAULT_MODIFIEDDATE_OPERATOR As String = "File Rename Default Modified Date Operator: "
    Public Const gstrPREF_FIELDNAME_FILE_RENAME_DEFAULT_FILESIZE_OPERATOR As String = "File Rename Default File Size Operator: "
    Public Const gstrPREF_FIELDNAME_FILE_RENAME_DEFAULT_CREATEDDATE_VALUE As String = "File Rename Default Created Date Value: "
    Public Const gstrPREF_FIELDNAME_FILE_RENAME_DEFAULT_MODIFIEDDATE_VALUE As String = "File Rename Default Modified Date Value: "
    Public Const gstrPREF_FIELDNAME_FILE_RENAME_DEFAULT_FILESIZE_VALUE As String = "File Rename Default File Size Value: "

    Public Const gstrPREF_FIELDNAME_FOLDER_RENAME_DEFAULT_OVERWRITE As String = "Folder Rename Default Overwrite: "
    Public Const gstrPREF_FIELDNAME_FOLDER_RENAME_DEFAULT_ATTRIBUTES As String = "Folder Rename Default Attributes: "
    Public Const gstrPREF_FIELDNAME_FOLDER_RENAME_DEFAULT_ARCHIVE As String = "Folder Rename Default Archive: "
    Public Const gstrPREF_FIELDNAME_FOLDER_RENAME_DEFAULT_COMPRESSED As String = "Folder Rename Default Compressed: "
    Public Const gstrPREF_FIELDNAME_FOLDER_RENAME_DEFAULT_HIDDEN As String = "Folder Rename Default Hidden: "
    Public Const gstrPREF_FIELDNAME_FOLDER_RENAME_DEFAULT_READONLY As String = "Folder Rename Default Read-only: "
    Public Const gstrPREF_FIELDNAME_FOLDER_RENAME_DEFAULT_SYSTEM As String = "Folder Rename Default System: "
    Public Const gstrPREF_FIELDNAME_FOLDER_RENAME_DEFAULT_ARCHIVE_OPERATOR As String = "Folder Rename Default Archive Operator: "
    Public Const gstrPREF_FIELDNAME_FOLDER_RENAME_DEFAULT_COMPRESSED_OPERATOR As String = "Folder Rename Default Compressed Operator: "
    Public Const gstrPREF_FIELDNAME_FOLDER_RENAME_DEFAULT_HIDDEN_OPERATOR As String = "Folder Rename Default Hidden Operator: "
    Public Const gstrPREF_FIELDNAME_FOLDER_RENAME_DEFAULT_READONLY_OPERATOR As String = "Folder Rename Default Read-only Operator: "
    Public Const gstrPREF_FIELDNAME_FOLDER_RENAME_DEFAULT_SYSTEM_OPERATOR As String = "Folder Rename Default System Operator: "
    Public Const gstrPREF_FIELDNAME_FOLDER_RENAME_DEFAULT_CREATEDDATE As String = "Folder Rename Default Created Date: "
    Public Const gstrPREF_FIELDNAME_FOLDER_RENAME_DEFAULT_MODIFIEDDATE As String = "Folder Rename Default Modified Date: "
    Public Const gstrPREF_FIELDNAME_FOLDER_RENAME_DEFAULT_FILESIZE As String = "Folder Rename Default File Size: "
    Public Const gstrPREF_FIELDNAME_FOLDER_RENAME_DEFAULT_CREATEDDATE_OPERATOR As String = "Folder Rename Default Created Date Operator: "
    Public Const gstrPREF_FIELDNAME_FOLDER_RENAME_DEFAULT_MODIFIEDDATE_OPERATOR As String = "Folder Rename Default Modified Date Operator: "
    Public Const gstrPREF_FIELDNAME_FOLDER_RENAME_DEFAULT_FILESIZE_OPERATOR As String = "Folder Rename Default File Size Operator: "
    Public Const gstrPREF_FIELDNAME_FOLDER_RENAME_DEFAULT_CREATEDDATE_VALUE As String = "Folder Rename Default Created Date Value: "
    Public Const gstrPREF_FIELDNAME_FOLDER_RENAME_DEFAULT_MODIFIEDDATE_VALUE As String = "Folder Rename Default Modified Date Value: "
    ''' <summary>
    ''' This label closes a set of 172 labels that pairs one to one, by suffix, with the 172 keys of
    ''' the eight groups. The file action path label at the head of the region stands apart from
    ''' that set.
    ''' </summary>
    Public Const gstrPREF_FIELDNAME_FOLDER_RENAME_DEFAULT_FILESIZE_VALUE As String = "Folder Rename Default File Size Value: "
#End Region

    ''' <summary>
    ''' The flip key repeats the action name, "FLIPIMAGE" followed by "FLIPIMAGETYPE". The resize
    ''' key further down ends with the same "FLIPIMAGETYPE", so an ends-with test on that text
    ''' returns both.
    ''' </summary>
    Public Const gstrPREF_FLIPIMAGE_FLIPIMAGETYPE As String = "FLIPIMAGEFLIPIMAGETYPE"

    ''' <summary>
    ''' GOTORECORDDEFAULTNAV begins "GOTORECORD", while the other three go-to-record keys have
    ''' another word straight after "GOTOREC". Only "GOTOREC" is a prefix shared by all four.
    ''' </summary>
    Public Const gstrPREF_GOTORECORDDEFAULTNAV As String = "GOTORECORDDEFAULTNAV"
    Public Const gstrPREF_GOTORECMARKREORD As String = "GOTORECMARKRECORD"
    Public Const gstrPREF_GOTORECSKIPRECORD As String = "GOTORECSKIPRECORD"
    Public Const gstrPREF_GOTORECSKIPRECOPTONS As String = "GOTORECSKIPRECOPTIONS"

    ''' <summary>
    ''' These two are the only keys in the module that begin with "IF"; the "IGNORE" keys part from
    ''' them at the second letter.
    ''' </summary>
    Public Const gstrPREF_IFCOMPLEXDEFAULT As String = "IFCOMPLEXDEFAULT"
    Public Const gstrPREF_IFCOMPARETYPE As String = "IFCOMPARETYPE"

    ''' <summary>
    ''' The join-images type key repeats the action name, "JOINIMAGES" twice, as the flip, pad and
    ''' rotate type keys do. "JOINIMAGESSPACESIZE" does not repeat it.
    ''' </summary>
    Public Const gstrPREF_JOINIMAGES_JOINIMAGESTYPE As String = "JOINIMAGESJOINIMAGESTYPE"
    Public Const gstrPREF_JOINIMAGES_SPACESIZE As String = "JOINIMAGESSPACESIZE"

    Public Const gstrPREF_LABELIMAGE_LABELTEXT As String = "LABELIMAGELABELTEXT"

    Public Const gstrPREF_LAUNCHAPPAGAINDEFAULT As String = "LAUNCHAPPAGAINDEFAULT"

    ''' <summary>
    ''' The three loop keys begin with "LOOP". LOOPSTARTAT and LOOPENDAT are separate texts, and
    ''' nothing in this module relates their values to each other.
    ''' </summary>
    Public Const gstrPREF_LOOPTYPEDEFAULT As String = "LOOPTYPEDEFAULT"
    Public Const gstrPREF_LOOPSTARTAT As String = "LOOPSTARTAT"
    Public Const gstrPREF_LOOPENDAT As String = "LOOPENDAT"

    ''' <summary>
    ''' "MARKRECORDTARGETRECORD" is the ending of "UNMARKRECORDTARGETRECORD". A contains or
    ''' ends-with test on a mark-record key therefore also matches its unmark counterpart, while a
    ''' starts-with test does not.
    ''' </summary>
    Public Const gstrPREF_MARKRECORD_TARGETRECORD As String = "MARKRECORDTARGETRECORD"
    Public Const gstrPREF_MARKRECORD_STARTRECORD As String = "MARKRECORDSTARTRECORD"
    Public Const gstrPREF_MARKRECORD_ENDRECORD As String = "MARKRECORDENDRECORD"
    Public Const gstrPREF_MARKRECORD_SPECIFICRECORD As String = "MARKRECORDSPECIFICRECORD"

    ''' <summary>
    ''' A starts-with test on "MOVE" finds these two highlight keys and none of the move-window
    ''' keys, whose texts begin with "DEFAULT" or "DISABLE".
    ''' </summary>
    Public Const gstrPREF_MOVEHIGHLIGHT_ROW As String = "MOVEHIGHLIGHTROW"
    Public Const gstrPREF_MOVEHIGHLIGHT_COLUMN As String = "MOVEHIGHLIGHTCOLUMN"

    ''' <summary>
    ''' Key texts in this part carry no action name: "DEFAULTLOCATION", "DEFAULTX", "DEFAULTY",
    ''' "DEFAULTSIZE", "DEFAULTWIDTH", "DEFAULTHEIGHT". Each must stay different from every other
    ''' key text in the module.
    ''' </summary>
    Public Const gstrPREF_MOVEWINDOW_DEFAULT_LOCATION As String = "DEFAULTLOCATION"
    ''' <summary>
    ''' These thirteen constants are readable position labels, not keys. A comparison with one of
    ''' them matches only the exact wording.
    ''' </summary>
    Public Const gstrMOVEWINDOW_TOPLEFT As String = "Top left corner of the screen"
    ''' <summary>
    ''' The corner labels all end "corner of the screen", and the middle labels all end "middle of
    ''' the screen". An ends-with test on either phrase picks out four labels.
    ''' </summary>
    Public Const gstrMOVEWINDOW_TOPRIGHT As String = "Top right corner of the screen"
    Public Const gstrMOVEWINDOW_BOTTOMLEFT As String = "Bottom left corner of the screen"
    Public Const gstrMOVEWINDOW_BOTTOMRIGHT As String = "Bottom right corner of the screen"
    Public Const gstrMOVEWINDOW_TOPMIDDLE As String = "Top middle of the screen"
    Public Const gstrMOVEWINDOW_BOTTOMMIDDLE As String = "Bottom middle of the screen"
    Public Const gstrMOVEWINDOW_LEFTMIDDLE As String = "Left middle of the screen"
    Public Const gstrMOVEWINDOW_RIGHTMIDDLE As String = "Right middle of the screen"
    ''' <summary>
    ''' Five labels begin "Centered on": this one and the four half-screen choices after it. Only
    ''' this one says "the screen"; the others name a half, as in "Centered on left half of screen",
    ''' with no "the" before "screen", so an exact comparison must use that wording.
    ''' </summary>
    Public Const gstrMOVEWINDOW_CENTERED As String = "Centered on the screen"
    Public Const gstrMOVEWINDOW_CENTEREDLEFT As String = "Centered on left half of screen"
    Public Const gstrMOVEWINDOW_CENTEREDRIGHT As String = "Centered on right half of screen"
    Public Const gstrMOVEWINDOW_CENTEREDTOP As String = "Centered on top half of screen"
    Public Const gstrMOVEWINDOW_CENTEREDBOTTOM As String = "Centered on bottom half of screen"
    ''' <summary>
    ''' "Specific location" is the only position label here without the word "screen".
    ''' </summary>
    Public Const gstrMOVEWINDOW_SPECIFICLOCATION As String = "Specific location"

    ''' <summary>
    ''' DEFAULTX and DEFAULTY carry no move-window part and differ only in their last letter. Both
    ''' begin with "DEFAULT", as DEFAULTWIDTH and DEFAULTHEIGHT of the resize-window group do.
    ''' </summary>
    Public Const gstrPREF_MOVEWINDOW_DEFAULT_X As String = "DEFAULTX"
    Public Const gstrPREF_MOVEWINDOW_DEFAULT_Y As String = "DEFAULTY"
    ''' <summary>
    ''' DISABLEAUTOCORRECTION carries no move-window part either. It shares only its first three
    ''' letters, "DIS", with DISPLAYMESSAGEDEFAULTTYPE.
    ''' </summary>
    Public Const gstrPREF_MOVEWINDOW_DISABLEAUTOCORRECTION As String = "DISABLEAUTOCORRECTION"

    Public Const gstrPREF_MUTEACTIONDEFAULT As String = "MUTEACTIONDEFAULT"

    Public Const gstrPREF_NAVIGATEWEBDEFAULT As String = "NAVIGATEWEBDEFAULT"

    ''' <summary>
    ''' All seven pad keys begin "PADIMAGEPAD". The four side keys and PADALLSIDES are separate
    ''' texts, so an all-sides value and per-side values can be stored together, with nothing here
    ''' choosing between them.
    ''' </summary>
    Public Const gstrPREF_PADIMAGE_PADIMAGETYPE As String = "PADIMAGEPADIMAGETYPE"
    Public Const gstrPREF_PADIMAGE_PADIMAGECOLOR As String = "PADIMAGEPADIMAGECOLOR"
    Public Const gstrPREF_PADIMAGE_PADRIGHT As String = "PADIMAGEPADRIGHT"
    Public Const gstrPREF_PADIMAGE_PADLEFT As String = "PADIMAGEPADLEFT"
    Public Const gstrPREF_PADIMAGE_PADTOP As String = "PADIMAGEPADTOP"
    Public Const gstrPREF_PADIMAGE_PADBOTTOM As String = "PADIMAGEPADBOTTOM"
    Public Const gstrPREF_PADIMAGE_PADALLSIDES As String = "PADIMAGEPADALLSIDES"

    Public Const gstrPREF_PIXELEXISTSCOLORMODE As String = "PIXELEXISTSCOLORMODE"
    Public Const gstrPREF_PIXELEXISTSTHRESHOLD As String = "PIXELEXISTSTHRESHOLD"
    Public Const gstrPREF_PIXELEXISTSANCHOR As String = "PIXELEXISTSANCHOR"

    Public Const gstrPREF_PLAYSOUNDDEFAULTSOUND As String = "PLAYSOUNDDEFAULTSOUND"
    Public Const gstrPREF_PLAYSOUNDAUTOUNMUTE As String = "PLAYSOUNDAUTOUNMUTE"

    Public Const gstrPREF_PRINTREPORT_REPORTTYPE As String = "PRINTREPORTREPORTTYPE"

    ''' <summary>
    ''' The key text "RESIZEIMAGEFLIPIMAGETYPE" differs from the "FLIPIMAGEFLIPIMAGETYPE" of
    ''' gstrPREF_FLIPIMAGE_FLIPIMAGETYPE. The two therefore hold separate values.
    ''' </summary>
    Public Const gstrPREF_RESIZEIMAGE_FLIPIMAGETYPE As String = "RESIZEIMAGEFLIPIMAGETYPE"
    ''' <summary>
    ''' Unlike the flip key above, the width, height and colour keys do not repeat the action name:
    ''' "RESIZEIMAGE" &amp; "WIDTH" = "RESIZEIMAGEWIDTH". A starts-with test on "RESIZEIMAGE"
    ''' returns all four resize-image keys and none of the resize-window keys.
    ''' </summary>
    Public Const gstrPREF_RESIZEIMAGE_RESIZEIMAGEWIDTH As String = "RESIZEIMAGEWIDTH"
    Public Const gstrPREF_RESIZEIMAGE_RESIZEIMAGEHEIGHT As String = "RESIZEIMAGEHEIGHT"
    Public Const gstrPREF_RESIZEIMAGE_RESIZEIMAGECOLOR As String = "RESIZEIMAGECOLOR"

    ''' <summary>
    ''' "DEFAULTSIZE" holds a resize-window choice but carries no resize-window part, and no other
    ''' key in the module begins with it.
    ''' </summary>
    Public Const gstrPREF_RESIZEWINDOW_DEFAULT_SIZE As String = "DEFAULTSIZE"
    ''' <summary>
    ''' These seventeen constants are readable size labels, not keys. The percentages exist only
    ''' inside the text; nothing in this module turns "Left 40% of the screen" into the number 40.
    ''' </summary>
    Public Const gstrRESIZEWINDOW_TOPLEFTQUARTER As String = "Top left quarter of the screen"
    Public Const gstrRESIZEWINDOW_TOPRIGHTQUARTER As String = "Top right quarter of the screen"
    Public Const gstrRESIZEWINDOW_BOTTOMLEFTQUARTER As String = "Bottom left quarter of the screen"
    Public Const gstrRESIZEWINDOW_BOTTOMRIGHTQUARTER As String = "Bottom right quarter of the screen"
    ''' <summary>
    ''' The left and right labels come in 40, 50 and 60 percent. The whole-screen labels come in 40,
    ''' 60, 80 and 100 percent and end "of the screen size" rather than "of the screen", so "Left
    ''' 40% of the screen" and "40% of the screen size" are different texts.
    ''' </summary>
    Public Const gstrRESIZEWINDOW_LEFT40PERCENT As String = "Left 40% of the screen"
    Public Const gstrRESIZEWINDOW_LEFT50PERCENT As String = "Left 50% of the screen"
    Public Const gstrRESIZEWINDOW_LEFT60PERCENT As String = "Left 60% of the screen"
    Public Const gstrRESIZEWINDOW_RIGHT40PERCENT As String = "Right 40% of the screen"
    Public Const gstrRESIZEWINDOW_RIGHT50PERCENT As String = "Right 50% of the screen"
    Public Const gstrRESIZEWINDOW_RIGHT60PERCENT As String = "Right 60% of the screen"
    ''' <summary>
    ''' "Top half of the screen" here and the move-window label "Centered on top half of screen" are
    ''' different texts. No label in the resize set equals any label in the move set.
    ''' </summary>
    Public Const gstrRESIZEWINDOW_TOPHALF As String = "Top half of the screen"
    Public Const gstrRESIZEWINDOW_BOTTOMHALF As String = "Bottom half of the screen"
    Public Const gstrRESIZEWINDOW_40PERCENT As String = "40% of the screen size"
    Public Const gstrRESIZEWINDOW_60PERCENT As String = "60% of the screen size"
    Public Const gstrRESIZEWINDOW_80PERCENT As String = "80% of the screen size"
    Public Const gstrRESIZEWINDOW_100PERCENT As String = "100% of the screen size"
    ''' <summary>
    ''' "Specific size" is the only resize label without "screen", as "Specific location" is in the
    ''' move set.
    ''' </summary>
    Public Const gstrRESIZEWINDOW_SPECIFICSIZE As String = "Specific size"

    Public Const gstrPREF_RESIZEWINDOW_DEFAULT_WIDTH As String = "DEFAULTWIDTH"
    Public Const gstrPREF_RESIZEWINDOW_DEFAULT_HEIGHT As String = "DEFAULTHEIGHT"
    ''' <summary>
    ''' These two are numbers rather than key texts, typed Integer, with 300 for each. They pair
    ''' with DEFAULTWIDTH and DEFAULTHEIGHT by name only; nothing here ties them together.
    ''' </summary>
    Public Const glngRESIZEWINDOW_DEFAULT_WIDTH_VALUE As Integer = 300
    ''' <summary>
    ''' Both numbers are 300. Changing one leaves the other at 300, so the two sizes stay equal only
    ''' while both are changed together.
    ''' </summary>
    Public Const glngRESIZEWINDOW_DEFAULT_HEIGHT_VALUE As Integer = 300

    ''' <summary>
    ''' "ROTATEIMAGEROTATEIMAGE" starts both rotate keys, and they differ only in the final TYPE or
    ''' CUSTOM. A starts-with test on that text returns both.
    ''' </summary>
    Public Const gstrPREF_ROTATEIMAGE_ROTATEIMAGETYPE As String = "ROTATEIMAGEROTATEIMAGETYPE"
    Public Const gstrPREF_ROTATEIMAGE_ROTATEIMAGECUSTOM As String = "ROTATEIMAGEROTATEIMAGECUSTOM"

    ''' <summary>
    ''' These are readable labels in lower case, not keys. Three encounter choices come here, and
    ''' eight record choices follow.
    ''' </summary>
    Public Const gstrRUNONCE_WHENTORUN_FIRSTENCOUNTER As String = "on first encounter"
    ''' <summary>
    ''' All eleven run-once labels begin "on ", so the opening word tells nothing about which choice
    ''' is meant. "on specific encounter" and "on specific record" share "on specific " and differ
    ''' only in the last word.
    ''' </summary>
    Public Const gstrRUNONCE_WHENTORUN_SPECIFICENCOUNTER As String = "on specific encounter"
    Public Const gstrRUNONCE_WHENTORUN_RECURRINGENCOUNTER As String = "on recurring encounter"

    ''' <summary>
    ''' The record choices come in four plain and "unmarked" pairs: first, specific, recurring and
    ''' last.
    ''' </summary>
    Public Const gstrRUNONCE_WHENTORUN_FIRSTREC As String = "on first record"
    ''' <summary>
    ''' Each unmarked label is its plain label with "unmarked " inserted before "record", so "on
    ''' first record" becomes "on first unmarked record". The plain label is therefore not a prefix
    ''' of the unmarked one, and a contains test on "unmarked" separates the two halves of each
    ''' pair.
    ''' </summary>
    Public Const gstrRUNONCE_WHENTORUN_FIRSTUNMARKEDREC As String = "on first unmarked record"
    Public Const gstrRUNONCE_WHENTORUN_SPECIFICREC As String = "on specific record"
    Public Const gstrRUNONCE_WHENTORUN_SPECIFICUNMARKEDREC As String = "on specific unmarked record"
    Public Const gstrRUNONCE_WHENTORUN_RECURRINGREC As String = "on recurring record"
    Public Const gstrRUNONCE_WHENTORUN_RECURRINGUNMARKEDREC As String = "on recurring unmarked record"
    Public Const gstrRUNONCE_WHENTORUN_LASTREC As String = "on last record"
    Public Const gstrRUNONCE_WHENTORUN_LASTUNMARKEDREC As String = "on last unmarked record"

    ''' <summary>
    ''' The key text is "USEEXTERNALFILE", with neither the action name nor "VBS" in it. Nothing in
    ''' the text ties it to this action, so it must stay different from every other key here.
    ''' </summary>
    Public Const gstrPREF_RUNVBSCRIPT_USEEXTERNALVBSFILE As String = "USEEXTERNALFILE"

    ''' <summary>
    ''' A starts-with test on "SAVEIMAGE" returns this key, the overwrite key below it and
    ''' SAVEIMAGEBEFORECLOSING from the close-image group: three keys from two actions.
    ''' </summary>
    Public Const gstrPREF_SAVEIMAGE_SAVEIMAGETO As String = "SAVEIMAGESAVEIMAGETO"
    Public Const gstrPREF_SAVEIMAGE_OVERWRITEEXISTINTGFILE As String = "SAVEIMAGEOVERWRITEEXISTINGFILE"

    ''' <summary>
    ''' This key text is the same "CLOSEONLYWHENRUNNING" used by gstrPREF_CLOSEAPP_ONLYWHENRUNNING.
    ''' Both constants address one stored setting, so a value written through either is read back
    ''' through the other. Changing only one of the two strings separates them.
    ''' </summary>
    Public Const gstrPREF_SAVEPROJECT_ONLYWHENRUNNING As String = "CLOSEONLYWHENRUNNING"

    Public Const gstrPREF_SELECTITEMDEFAULT As String = "SELECTITEMDEFAULT"

    ''' <summary>
    ''' The send-data capitalisation and spaces keys differ from the copy-data keys only in SEND
    ''' against COPY; for example, "SENDDATAADJUSTCAPITALIZATION" against
    ''' "COPYDATAADJUSTCAPITALIZATION". Each action therefore keeps its own value.
    ''' </summary>
    Public Const gstrPREF_SENDDATAADJUSTCAPITALIZATION As String = "SENDDATAADJUSTCAPITALIZATION"
    Public Const gstrPREF_SENDDATAREMOVESPACES As String = "SENDDATAREMOVESPACES"
    Public Const gstrPREF_SENDDATABEHAVIOR As String = "SENDDATABEHAVIOR"
    ''' <summary>
    ''' "SENDDATAKEYBOARDSPEED" is the opening part of "SENDDATAKEYBOARDSPEEDOVERRIDE", so a
    ''' starts-with test on the speed key also matches the override key.
    ''' </summary>
    Public Const gstrPREF_SENDDATAKEYBOARDSPEED As String = "SENDDATAKEYBOARDSPEED"
    Public Const gstrPREF_SENDDATAKEYBOARDSPEEDOVERRIDE As String = "SENDDATAKEYBOARDSPEEDOVERRIDE"
    Public Const gstrPREF_SENDDATABYPASSKEYBOARD As String = "SENDDATABYPASSKEYBOARD"
    Public Const gstrPREF_SENDDATACLICKTARGETBEFSEND As String = "SENDDATACLICKTARGETBEFSEND"
    Public Const gstrPREF_SENDDATATABOUTAFTSEND As String = "SENDDATATABOUTAFTSEND"

    ''' <summary>
    ''' The key text begins "DISPLAYMESSAGE", not "SHOWMESSAGE", so it has to be taken from this
    ''' constant as written rather than built from the constant's name.
    ''' </summary>
    Public Const gstrPREF_SHOWMESSAGEDEFAULTTYPE As String = "DISPLAYMESSAGEDEFAULTTYPE"

    ''' <summary>
    ''' These are generic key texts with no SORTLIST part: "SORTMODE", "COMPARISONTYPE" and
    ''' "IGNORESPACES".
    ''' </summary>
    Public Const gstrPREF_SORTLIST_SORTMODE As String = "SORTMODE"
    ''' <summary>
    ''' "COMPARISONTYPE" here and "IFCOMPARETYPE" among the if-action keys are different texts, and
    ''' neither contains the other.
    ''' </summary>
    Public Const gstrPREF_SORTLIST_COMPARISONTYPE As String = "COMPARISONTYPE"
    ''' <summary>
    ''' "IGNORESPACES" and "IGNOREBREAKPOINTS" in the debugging region both begin with "IGNORE", so
    ''' a starts-with test on that word crosses the sort-list and debugging groups.
    ''' </summary>
    Public Const gstrPREF_SORTLIST_IGNORESPACES As String = "IGNORESPACES"

    ''' <summary>
    ''' This is the only key text in the module that contains a space. It names its setting only
    ''' with the space in place.
    ''' </summary>
    Public Const gstrPREF_STOPTASK_MSGTYPE As String = "STOP TASK"

    ''' <summary>
    ''' "SUPERCLICKCLICK" begins both the click-count and click-speed keys. The repeat-speed key has
    ''' "REPEAT" straight after "SUPERCLICK", so that longer start does not match it.
    ''' </summary>
    Public Const gstrPREF_SUPERCLICK_BUTTON As String = "SUPERCLICKBUTTON"
    Public Const gstrPREF_SUPERCLICK_CLICKCOUNT As String = "SUPERCLICKCLICKCOUNT"
    Public Const gstrPREF_SUPERCLICK_REPEATSPEED As String = "SUPERCLICKREPEATSPEED"
    Public Const gstrPREF_SUPERCLICK_CLICKSPEED As String = "SUPERCLICKCLICKSPEED"

    ''' <summary>
    ''' The four trim-away keys begin "TRIMIMAGETRIMAWAY" and the base type key does not, so a
    ''' starts-with test on that text returns only the four sides.
    ''' </summary>
    Public Const gstrPREF_TRIMIMAGE_BASEDONTYPE As String = "TRIMIMAGEBASEDONTYPE"
    Public Const gstrPREF_TRIMIMAGE_TRIMAWAYTOP As String = "TRIMIMAGETRIMAWAYTOP"
    Public Const gstrPREF_TRIMIMAGE_TRIMAWAYBOTTOM As String = "TRIMIMAGETRIMAWAYBOTTOM"
    Public Const gstrPREF_TRIMIMAGE_TRIMAWAYLEFT As String = "TRIMIMAGETRIMAWAYLEFT"
    Public Const gstrPREF_TRIMIMAGE_TRIMAWAYRIGHT As String = "TRIMIMAGETRIMAWAYRIGHT"

    ''' <summary>
    ''' These unmark keys are the mark-record keys with "UN" in front. A starts-with test on
    ''' "UNMARKRECORD" does not reach the mark keys, but a contains test on "MARKRECORD" reaches
    ''' both groups.
    ''' </summary>
    Public Const gstrPREF_UNMARKRECORD_TARGETRECORD As String = "UNMARKRECORDTARGETRECORD"
    Public Const gstrPREF_UNMARKRECORD_STARTRECORD As String = "UNMARKRECORDSTARTRECORD"
    Public Const gstrPREF_UNMARKRECORD_ENDRECORD As String = "UNMARKRECORDENDRECORD"
    Public Const gstrPREF_UNMARKRECORD_SPECIFICRECORD As String = "UNMARKRECRODSPECIFICRECORD"

    ''' <summary>
    ''' The key text begins "WAITFORCURSOR", so a starts-with test on "CURSOR" leaves it out. A
    ''' contains test on "CURSOR" finds all four cursor-related keys.
    ''' </summary>
    Public Const gsrtPREF_WIATFORCURSOR_WIATTYPE As String = "WAITFORCURSORWIATTYPE"

    Public Const gstrPREF_WINDOWCONTROLDEFAULT As String = "WINDOWCONTROLDEFAULT"

    Public Const gstrPREF_ZOOMBROWSER_ZOOMAMOUNT As String = "ZOOMBROWSERZOOMAMOUNT"
    Public Const gstrPREF_ZOOMBROWSER_ZOOMSELECTION As String = "ZOOMBROWSERZOOMSELECTION"

#End Region

#Region "Used for Actions Default Timing Preferences"
    ''' <summary>
    ''' "TIMINGDEFAULT" is the ending of "CUSTOMTIMINGDEFAULT" on the next line, so an ends-with or
    ''' contains test on the first key matches both.
    ''' </summary>
    Public Const gstrPREF_TIMINGDEFAULT As String = "TIMINGDEFAULT"
    Public Const gstrPREF_CUSTOMTIMINGDEFAULT As String = "CUSTOMTIMINGDEFAULT"

#End Region

#Region "Used for Actions Default Error Handling Preference"

    Public Const gstrPREF_ERRORHANDLINGDEFAULT As String = "ERRORHANDLINGDEFAULT"

#End Region

#Region "Used for Action Execution Preference"
    ''' <summary>
    ''' The create and edit execution keys differ only in their first word, and both end in
    ''' "ACTIONEXECUTION".
    ''' </summary>
    Public Const gstrPREF_CREATEACTIONEXECUTION As String = "CREATEACTIONEXECUTION"
    Public Const gstrPREF_EDITACTIONEXECUTION As String = "EDITACTIONEXECUTION"

#End Region

#Region "Used for Debugging Preferences"
    ''' <summary>
    ''' These keys are distinct from CHANGESPEEDFULLSPEED and CHANGESPEEDRUNSPEED above and are
    ''' stored apart from them.
    ''' </summary>
    Public Const gstrPREF_FULLSPEED As String = "FULLSPEED"
    ''' <summary>
    ''' "DEFAULTRUNSPEED" begins with "DEFAULT", so it is among the many keys a starts-with test on
    ''' that word returns. It also ends with "RUNSPEED", which it shares with CHANGESPEEDRUNSPEED.
    ''' </summary>
    Public Const gstrPREF_DEFAULTRUNSPEED As String = "DEFAULTRUNSPEED"
    Public Const gstrPREF_IGNOREBREAKPOINTS As String = "IGNOREBREAKPOINTS"
#End Region

#Region "Used for PerceiveIT Data Preference"
    ''' <summary>
    ''' "HIDEDATAATFULLSPEED" ends with "FULLSPEED", as FULLSPEED and CHANGESPEEDFULLSPEED do. An
    ''' ends-with test on "FULLSPEED" returns three separate settings.
    ''' </summary>
    Public Const gstrPREF_HIDEDATAATFULLSPEED As String = "HIDEDATAATFULLSPEED"

#End Region

#Region "Used for PerceiveIT Database Preference"
    ''' <summary>
    ''' DEFAULTDATABASETYPE and the path key DEFAULTDATABASEPATH share "DEFAULTDATABASE" and differ
    ''' only in TYPE against PATH.
    ''' </summary>
    Public Const gstrPREF_DEFAULTDATABASETYPE As String = "DEFAULTDATABASETYPE"

    Public Const gstrPREF_DEFAULTSQLSERVER As String = "DEFAULTSQLSERVER"
    ''' <summary>
    ''' "SPECIFICSQLPORT" ends with "SQLPORT", the next key, so a contains or ends-with test on
    ''' "SQLPORT" returns both.
    ''' </summary>
    Public Const gstrPREF_SPECIFICSQLPORT As String = "SPECIFICSQLPORT"
    Public Const gstrPREF_SQLPORT As String = "SQLPORT"
    ''' <summary>
    ''' SQLPORT, SQLAUTHENTICATION and SQLUSERNAME begin with "SQL"; DEFAULTSQLSERVER and
    ''' SPECIFICSQLPORT do not. A starts-with test on "SQL" therefore returns three of the five keys
    ''' that contain it.
    ''' </summary>
    Public Const gstrPREF_SQLAUTHENTICATION As String = "SQLAUTHENTICATION"
    Public Const gstrPREF_SQLUSERNAME As String = "SQLUSERNAME"

#End Region

#Region "Used for Script preferences"
    ''' <summary>
    ''' SHOWMOREINFO and SHOWDESCRIPTION begin with "SHOW", as SHOWWELCOMESCREEN in the first region
    ''' does. GROUPACTIONS shares no start with them.
    ''' </summary>
    Public Const gstrPREF_SHOWMOREINFO As String = "SHOWMOREINFO"
    Public Const gstrPREF_SHOWDESCRIPTION As String = "SHOWDESCRIPTION"
    Public Const gstrPREF_GROUPACTIONS As String = "GROUPACTIONS"

#End Region

    ''' <summary>
    ''' This key sits outside every region and belongs to none of the preference groups above.
    ''' </summary>
    Public Const gstrPREF_STRUCTUREVERSION As String = "STRUCTUREVERSION"

End Module
