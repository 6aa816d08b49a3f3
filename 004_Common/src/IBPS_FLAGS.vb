''' <summary>
''' Numeric codes grouped by the call family they belong to. Only the numbers carry meaning, so no
''' value may be renumbered. A name is meaningful only inside its own enum, because the same number
''' means different things in different enums.
''' </summary>
Public Class IBPS_FLAGS
		Public Enum TPAuth
			IBPS_NOAUTH = 0
			IBPS_SYSAUTH = 1
			IBPS_APPAUTH = 2
		End Enum
		''' <summary>
		''' These are return codes, not bit flags. 1 and 2 are separate values, and IBPS_EXIT is a
		''' single high bit set apart from them.
		''' </summary>
		Public Enum TPReturn
			' The following constants are used as return values from TPCALL (), TPGET (), TPRECV (), TPRETURN(), TPCANCEL ()
			IBPS_FAIL = 1
			IBPS_SUCCESS = 2
			' The following constant is only available under NT in 32-bit mode.
			' Returned by TPCALL () , TPGET (), TPRECV(), TPRETURN(), and TPCANCEL () when the event occurs in non-TP library code
			' (for example, user code or CORBA runtime code). The client application can continue normal processing after
			' relinquishing control.
			' It is the responsibility of the application developer to ensure this return value is sensible in the context of the
			' application logic.
			IBPS_EXIT = &H8000000
		End Enum
		Public Enum TPEVENT 'Application Condition Return Codes
			IBPS_EV_SENDONLY = 32
			IBPS_EV_SVCSUCC = 8
			IBPS_EV_SVCFAIL = 4
			IBPS_EV_SVCERR = 2
			IBPS_EV_DISCONIMM = 1
			IBPS_EV_NULL = 0
			TPEV_NONE = IBPS_EV_NULL
			TPEV_SENDONLY = IBPS_EV_SENDONLY
			TPEV_SVCSUCC = IBPS_EV_SVCSUCC
			TPEV_SVCFAIL = IBPS_EV_SVCFAIL
			TPEV_SVCERR = IBPS_EV_SVCERR
			TPEV_DISCONIMM = IBPS_EV_DISCONIMM
		End Enum
		Public Enum TPINITFLAG
			IBPS_TPMULTICONTEXTS = &H20
		End Enum
		''' <summary>
		''' Same event bits as TPEVENT, plus the send-only and receive-only bits. Those two share
		''' their values with TPFlags.IBPS_SENDONLY and TPFlags.IBPS_RECVONLY, so keep all three
		''' enums in step.
		''' </summary>
		Public Enum TPConversationEvent
			IBPS_EV_DISCONIMM = &H1
			IBPS_EV_SVCERR = &H2
			IBPS_EV_SVCFAIL = &H4
			IBPS_EV_SVCSUCC = &H8
			IBPS_EV_SENDONLY = &H20
			IBPS_SENDONLY = &H800
			IBPS_RECVONLY = &H1000
		End Enum
		''' <summary>
		''' Bit flags, combined with Or and tested with And. No Flags attribute is applied, so
		''' ToString on a combined value prints a number rather than names.
		''' </summary>
		Public Enum TPFlags
			IBPS_NOFLAGS = 0
			IBPS_NOBLOCK = &H1 '(0x00000001L) /* non-blocking requested */
			IBPS_SIGRSTRT = &H2 '(0x00000002L) /* system call restarts after signal */
			IBPS_NOREPLY = &H4 '(0x00000004L) /* rpc is noreply */
			IBPS_NOTRAN = &H8 '(0x00000008L) /* rpc is not to be in transaction */
			IBPS_TRAN = &H10 '(0x00000010L) /* rpc is to be in transaction */
			IBPS_NOTIME = &H20 '(0x00000020L) /* disable transaction timeout */
			IBPS_ABSOLUTE = &H40 '(0x00000040L) /* transaction timeout value absolute */
			IBPS_GETANY = &H80 '(0x00000080L) /* receive any message type */
			IBPS_NOCHANGE = &H100 '(0x00000100L) /* reply may not switch data types */
			IBPS_CONV = &H400 '(0x00000400L) /* conversational */
			IBPS_SENDONLY = &H800 '(0x00000800L) /* send only */
			IBPS_RECVONLY = &H1000 '(0x00001000L) /* receive only */
			IBPS_ACK = &H2000 '(0x00002000L) /* send an acknowledgement */
			''' <summary>
			''' Same value as IBPS_NOCHANGE. Once set, the two cannot be told apart, and a name
			''' lookup on &amp;H100 may return either one.
			''' </summary>
			IBPS_QREPLYQ = &H100 '(0x00000100L) /* use msgctrl->replyqueue */
			TPNOFLAGS = IBPS_NOFLAGS
			TPSIGRSTRT = IBPS_SIGRSTRT
			TPRECVONLY = IBPS_RECVONLY

		End Enum
		Public Enum TPQueue 'TPQCTL flags
			IBPS_QCORRID = &H1 '*/ set/get using correlation ID */
			IBPS_QFAILUREQ = &H2 '*/ set/get using failure queue name */
			IBPS_QBEFOREMSGID = &H4 '*/ enqueue before this message ID */
			IBPS_QGETBYMSGIDOLD = &H8 '*/ dequeue by msgid - older version */
			IBPS_QMSGID = &H10 '*/ set/get using msgid */
			IBPS_QPRIORITY = &H20 '*/ set/get using message priority */
			IBPS_QTOP = &H40 '*/ enqueue at queue top */
			IBPS_QWAIT = &H80 '*/ wait if message buffers are exhausted */
			IBPS_QREPLYQ = &H100 '*/ set/get using reply queue name */
			IBPS_QTIME_ABS = &H200 '*/ set/get using absolute expiration time */
			IBPS_QTIME_REL = &H400 '*/ set/get using relative expiration time */
			IBPS_QGETBYCORRIDOLD = &H800 '*/ dequeue by corrid - older version */
			IBPS_QPEEK = &H1000 '*/ non-destructive dequeue - any message */
			IBPS_QDELIVERYQOS = &H2000 '*/ set/get delivery mode */
			IBPS_QREPLYQOS = &H4000 '*/ set/get reply delivery mode */
			IBPS_QEXPTIME_ABS = &H8000 '*/ set/get using absolute expiration time */
			IBPS_QEXPTIME_REL = &H10000 '*/ set/get using relative expiration time */
			IBPS_QEXPTIME_NONE = &H20000 '*/ never expire */

			''' <summary>
			''' Composite values. &amp;H40008 is &amp;H40000 Or IBPS_QGETBYMSGIDOLD, and &amp;H80800
			''' is &amp;H80000 Or IBPS_QGETBYCORRIDOLD. A test with And against the older flag is
			''' therefore true for these as well.
			''' </summary>
			IBPS_QGETBYMSGID = &H40008
			IBPS_QGETBYCORRID = &H80800
			''' <summary>
			''' These reuse the values of IBPS_QCORRID and IBPS_QBEFOREMSGID. A value of &amp;H1 or
			''' &amp;H4 matches both names, and a name lookup may return either.
			''' </summary>
			IBPS_QQOSDEFAULTPERSIST = &H1 '*/ use default queue persistance mode */
			IBPS_QQOSNONPERSISTENT = &H4 '*/ treat message as non-persistent */
		End Enum
		''' <summary>
		''' IBPS_MINVAL and IBPS_MAXVAL are bounds, not errors, so real codes run from 1 to 25. A
		''' range check must exclude both ends. A new code goes below IBPS_MAXVAL, which then moves
		''' up.
		''' </summary>
		Public Enum TPErrorValue
			IBPS_MINVAL = 0  '/*minimum tperrno value*/
			IBPS_EABORT = 1  '/*transaction undone*/
			IBPS_EBADDESC = 2  '/*invalid cd argument*/
			IBPS_EBLOCK = 3  '/*blocking situation exists with BLOCK specified*/
			IBPS_EINVAL = 4  '/*invalid argument to function*/
			IBPS_ELIMIT = 5  '/*system limit reached*/
			IBPS_ENOENT = 6
			IBPS_EOS = 7  '/*operating system error*/
			IBPS_EPERM = 8
			IBPS_EPROTO = 9  '/*routine called in invalid state*/
			IBPS_ESVCERR = 10  '/*the service returned a tpreturn() failure (service error)*/
			IBPS_ESVCFAIL = 11  '/*the service failed due to a logic error (service exception)*/
			IBPS_ESYSTEM = 12  '/*a fatal TP system error has occurred*/
			IBPS_ETIME = 13  '/*transaction timeout error*/
			IBPS_ETRAN = 14  '/*error in starting or committing a transaction*/
			IBPS_GOTSIG = 15  '/*signal received*/
			IBPS_ERMERR = 16  '/*resource manager error*/
			IBPS_EITYPE = 17  '/*incorrect input data type*/
			IBPS_EOTYPE = 18  '/*output buffer overflow*/
			IBPS_ERELEASE = 19  '/*version error; trying to initialize with a mismatched server version*/
			IBPS_EHAZARD = 20  '/*at least one resource manager is in a hazard state*/
			IBPS_EHEURISTIC = 21  '/*at least one resource manager has heuristically completed*/
			IBPS_EEVENT = 22  '/*event from non-TP library code, IBPS_EXIT is returned.*/
			IBPS_EMATCH = 23  '/*attempt to dequeue a corrupted message (DCE only)*/
			IBPS_EDIAGNOSTIC = 24  '/*Error diagnostic error (DCE only)*/
			IBPS_EMIB = 25  '/*ENOSPC error condition in Message Queue Manager (UNIX only)*/
			IBPS_MAXVAL = 26  '/*maximum tperrno value*/
		End Enum
		''' <summary>
		''' Same bounds pattern as TPErrorValue. Detail codes run from 1 to 14, with 0 and 15 as the
		''' limits.
		''' </summary>
		Public Enum TPErrorDetail

			IBPS_ED_MINVAL = 0  '/*minimum enum value*/
			IBPS_ED_SVCTIMEOUT = 1  '/*transaction timeout by transaction manager*/
			IBPS_ED_TERM = 2  '/*Domains-initiated server termination*/
			IBPS_ED_NOUNSOLHANDLER = 3  '/*No unsolicited message handler registered*/
			IBPS_ED_NOCLIENT = 4  '/*No client identifier*/
			IBPS_ED_DOMAINUNREACHABLE = 5  '/*System break call failed*/
			IBPS_ED_CLIENTDISCONNECTED = 6  '/*Client no longer connected*/
			IBPS_ED_PERM = 7  '/*Permission denied*/
			IBPS_ED_OTS_INTERNAL = 8  '/*Internal OTS error*/
			IBPS_ED_INVALID_CERTIFICATE = 9  '/*Invalid security certificate*/
			IBPS_ED_INVALID_SIGNATURE = 10  '/*Invalid security signature*/
			IBPS_EDDECRYPTION_FAILURE = 11  '/*Decryption error*/
			IBPS_ED_INVALIDCONTEXT = 12  '/*Invalid transaction context*/
			IBPS_ED_INVALID_XA_TRANSACTION = 13  '/*Operation is not supported on a XA transaction*/
			IBPS_ED_MBCONV = 14  '/*bad state transition*/
			IBPS_ED_MAXVAL = 15  '/*maximum enum value */
		End Enum

	End Class
