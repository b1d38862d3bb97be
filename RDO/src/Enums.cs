using System;
using System.Runtime.InteropServices;

namespace RDO
{
	/// <summary>
	/// AttributeConstants
	/// </summary>
	[Guid("B8F4259B-AB49-11CE-9296-08002B369A33")]
	public enum AttributeConstants
	{
		/// <summary>
		/// rdFixedColumn
		/// </summary>
		rdFixedColumn=	0x00000001,
		/// <summary>
		/// rdVariableColumn
		/// </summary>
		rdVariableColumn=	0x00000002,
		/// <summary>
		/// rdAutoIncrColumn
		/// </summary>
		rdAutoIncrColumn=	0x00000010,
		/// <summary>
		/// rdUpdatableColumn
		/// </summary>
		rdUpdatableColumn=	0x00000020,
		/// <summary>
		/// rdTimestampColumn
		/// </summary>
		rdTimestampColumn=	0x00000040,
	}
	/// <summary>
	/// ColumnStatusConstants
	/// </summary>
	[Guid("DAC898B3-A9FA-11CF-817E-00AA00A40C25")]
	public enum ColumnStatusConstants
	{
		/// <summary>
		/// rdColUnmodified
		/// </summary>
		rdColUnmodified=	0x00000000,
		/// <summary>
		/// rdColModified
		/// </summary>
		rdColModified=		0x00000001,
	}
	/// <summary>
	/// CursorDriverConstants
	/// </summary>
	[Guid("B8F42591-AB49-11CE-9296-08002B369A33")]
	public enum CursorDriverConstants
	{
		/// <summary>
		/// rdUseIfNeeded
		/// </summary>
		rdUseIfNeeded=		0,
		/// <summary>
		/// rdUseOdbc
		/// </summary>
		rdUseOdbc=			1,
		/// <summary>
		/// rdUseServer
		/// </summary>
		rdUseServer=		2,
		/// <summary>
		/// rdUseClientBatch
		/// </summary>
		rdUseClientBatch=	3,
		/// <summary>
		/// rdUseNone
		/// </summary>
		rdUseNone=			4,
	}
	/// <summary>
	/// DataTypeConstants
	/// </summary>
	[Guid("B8F4259D-AB49-11CE-9296-08002B369A33")]
	public enum DataTypeConstants
	{
		/// <summary>
		/// rdTypeCHAR
		/// </summary>
		rdTypeCHAR=				1,
		/// <summary>
		/// rdTypeNUMERIC
		/// </summary>
		rdTypeNUMERIC=			2,
		/// <summary>
		/// rdTypeDECIMAL
		/// </summary>
		rdTypeDECIMAL=			3,
		/// <summary>
		/// rdTypeINTEGER
		/// </summary>
		rdTypeINTEGER=			4,
		/// <summary>
		/// rdTypeSMALLINT
		/// </summary>
		rdTypeSMALLINT=			5,
		/// <summary>
		/// rdTypeFLOAT
		/// </summary>
		rdTypeFLOAT=			6,
		/// <summary>
		/// rdTypeREAL
		/// </summary>
		rdTypeREAL=				7,
		/// <summary>
		/// rdTypeDOUBLE
		/// </summary>
		rdTypeDOUBLE=			8,
		/// <summary>
		/// rdTypeDATE
		/// </summary>
		rdTypeDATE=				9,
		/// <summary>
		/// rdTypeTIME
		/// </summary>
		rdTypeTIME=				10,
		/// <summary>
		/// rdTypeTIMESTAMP
		/// </summary>
		rdTypeTIMESTAMP=		11,
		/// <summary>
		/// rdTypeVARCHAR
		/// </summary>
		rdTypeVARCHAR=			12,
		/// <summary>
		/// rdTypeLONGVARCHAR
		/// </summary>
		rdTypeLONGVARCHAR=		(-1),
		/// <summary>
		/// rdTypeBINARY
		/// </summary>
		rdTypeBINARY=			(-2),
		/// <summary>
		/// rdTypeVARBINARY
		/// </summary>
		rdTypeVARBINARY=		(-3),
		/// <summary>
		/// rdTypeLONGVARBINARY
		/// </summary>
		rdTypeLONGVARBINARY=	(-4),
		/// <summary>
		/// rdTypeBIGINT
		/// </summary>
		rdTypeBIGINT=			(-5),
		/// <summary>
		/// rdTypeTINYINT
		/// </summary>
		rdTypeTINYINT=			(-6),
		/// <summary>
		/// rdTypeBIT
		/// </summary>
		rdTypeBIT=				(-7),
		/// <summary>
		/// rdTypeWCHAR
		/// </summary>
		rdTypeWCHAR=			(-8),
		/// <summary>
		/// rdTypeWVARCHAR
		/// </summary>
		rdTypeWVARCHAR=			(-9),
		/// <summary>
		/// rdTypeWLONGVARCHAR
		/// </summary>
		rdTypeWLONGVARCHAR=		(-10),
		/// <summary>
		/// rdTypeGUID
		/// </summary>
		rdTypeGUID=				(-11),
	}
	/// <summary>
	/// DirectionConstants
	/// </summary>
	[Guid("B8F4259E-AB49-11CE-9296-08002B369A33")]
	public enum DirectionConstants
	{
		/// <summary>
		/// rdParamInput
		/// </summary>
		rdParamInput=				0,
		/// <summary>
		/// rdParamInputOutput
		/// </summary>
		rdParamInputOutput=			1,
		/// <summary>
		/// rdParamOutput
		/// </summary>
		rdParamOutput=				2,
		/// <summary>
		/// rdParamReturnValue
		/// </summary>
		rdParamReturnValue=			3,
	}
}
