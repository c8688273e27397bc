Option Strict Off
Option Explicit On

Imports MiraRex
Imports GalvoTra

<ComClass()>
Partial Public Class CEngine_Database

	'base API providers
	
	'system classes
	
	'standard datasource variables

	Public Event LogHistory As LogHistoryEventHandler

	'standard error handler

	'send message back to program mainframe
	Public Event FTNotify As FTNotifyEventHandler
	Public Event FTQuery As FTQueryEventHandler

	'wait message display events; used with CWaitMessage class and FTWait.dll
	Public Event WaitMsgLoad As WaitMsgLoadEventHandler
	Public Event WaitMsgRecProcessed As WaitMsgRecProcessedEventHandler
	Public Event WaitMsgProgress As WaitMsgProgressEventHandler
	Public Event WaitMsgClose As WaitMsgCloseEventHandler
	'current data record change monitor
	Public Event RecValWillChange As RecValWillChangeEventHandler
	Public Event RecValChangeCompleted As RecValChangeCompletedEventHandler

	Public Event BeforeOpenDatabase As BeforeOpenDatabaseEventHandler
	Public Event AfterOpenDatabase As AfterOpenDatabaseEventHandler
	Public Event BeforeCloseDatabase As BeforeCloseDatabaseEventHandler

End Class
