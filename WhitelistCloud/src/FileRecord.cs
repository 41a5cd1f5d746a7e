/*
 * Holds one file's record: its name, path, hash, publisher and size, integer flags and verdicts,
 * three probability scores and a composite score, user and machine data, and a manual verdict with
 * its date and analyst. The constructor takes all twenty values and passes each one through its
 * setter, putting string.Empty in place of null strings. Each stored value is read by a
 * parameterless method and written by a one-argument overload that has the same name. Dispose only
 * records that disposal took place.
 */
using System;
using System.Runtime.Serialization;

[DataContract]
internal class FileRecord : IDisposable
{
	private DateTime timeStamp;
	private int validFile;
	private int trustedFile;
	private int safeFile;
	private string fileName;
	private string filePath;
	private string fileHash;
	private string filePublisher;
	private ulong fileSize;
	private int smartScreenResult;
	private double algorithm1Probability;
	private double algorithm2Probability;
	private double algorithm3Probability;
	private double voodooAiComposite;
	private string user;
	private int userManuallyAllowed;
	private int userFalsePositive;
	private int machineId;
	private int manualVerdict;
	private DateTime manualVerdictDate;
	private string malwareAnalyst;
	/// <summary>
	/// Dispose(bool) sets this flag and is the only code that reads it.
	/// </summary>
	private bool disposed;

	/// <summary>
	/// Arguments go through their setters in declaration order. The private setters for time stamp,
	/// user and manual verdict date are called here, and nowhere else in the class, so those three
	/// fields keep the values given now.
	/// </summary>
	internal FileRecord( DateTime timeStamp, int validFile, int trustedFile, int safeFile, string fileName, string filePath, string fileHash, string filePublisher, ulong fileSize, int smartScreenResult, double algorithm1Probability, double algorithm2Probability, double algorithm3Probability, double voodooAiComposite, string user, int userManuallyAllowed, int userFalsePositive, int machineId, int manualVerdict, DateTime manualVerdictDate, string malwareAnalyst )
	{
		this.TimeStamp( timeStamp );
		this.ValidFile( validFile );
		this.TrustedFile( trustedFile );
		this.SafeFile( safeFile );
		// Only the constructor turns null into string.Empty, so the six string getters return
		// non-null right after construction. The setters store whatever they receive, so a later
		// call with null brings null back.
		if ( fileName != null )
		{
			this.FileName( fileName );
		}
		else
		{
			this.FileName( string.Empty );
		}
		if ( filePath != null )
		{
			this.FilePath( filePath );
		}
		else
		{
			this.FilePath( string.Empty );
		}
		if ( fileHash != null )
		{
			this.FileHash( fileHash );
		}
		else
		{
			this.FileHash( string.Empty );
		}
		if ( filePublisher != null )
		{
			this.FilePublisher( filePublisher );
		}
		else
		{
			this.FilePublisher( string.Empty );
		}
		this.FileSize( fileSize );
		this.SmartScreenResult( smartScreenResult );
		// The three probabilities and the composite are stored as passed, with no range check. The
		// composite is taken as an argument and not worked out from the other three.
		this.Algorithm1Probability( algorithm1Probability );
		this.Algorithm2Probability( algorithm2Probability );
		this.Algorithm3Probability( algorithm3Probability );
		this.VoodooAiComposite( voodooAiComposite );
		if ( user != null )
		{
			this.User( user );
		}
		else
		{
			this.User( string.Empty );
		}
		this.UserManuallyAllowed( userManuallyAllowed );
		this.UserFalsePositive( userFalsePositive );
		this.MachineID( machineId );
		this.ManualVerdict( manualVerdict );
		this.ManualVerdictDate( manualVerdictDate );
		if ( malwareAnalyst != null )
		{
			this.MalwareAnalyst( malwareAnalyst );
		}
		else
		{
			this.MalwareAnalyst( string.Empty );
		}
	}

	/// <summary>
	/// Accessors are overloaded methods rather than properties, so callers write TimeStamp() to
	/// read a value and TimeStamp(x) to write it.
	/// </summary>
	internal DateTime TimeStamp()
	{
		return this.timeStamp;
	}

	/// <summary>
	/// Time stamp, manual verdict date and user have private setters, so they cannot change once the
	/// constructor has run.
	/// </summary>
	private void TimeStamp( DateTime value )
	{
		this.timeStamp = value;
	}

	/// <summary>
	/// The integer fields accept any int value without validation, so this record places no limits
	/// on which codes a caller may store.
	/// </summary>
	internal int ValidFile()
	{
		return this.validFile;
	}

	internal void ValidFile( int value )
	{
		this.validFile = value;
	}

	internal int TrustedFile()
	{
		return this.trustedFile;
	}

	internal void TrustedFile( int value )
	{
		this.trustedFile = value;
	}

	internal int SafeFile()
	{
		return this.safeFile;
	}

	internal void SafeFile( int value )
	{
		this.safeFile = value;
	}

	internal string FileName()
	{
		return this.fileName;
	}

	internal void FileName( string value )
	{
		this.fileName = value;
	}

	internal string FilePath()
	{
		return this.filePath;
	}

	internal void FilePath( string value )
	{
		this.filePath = value;
	}

	internal string FileHash()
	{
		return this.fileHash;
	}

	internal void FileHash( string value )
	{
		this.fileHash = value;
	}

	/// <summary>
	/// The class is internal, so this public getter is reachable only where the type itself is
	/// visible.
	/// </summary>
	public string FilePublisher()
	{
		return this.filePublisher;
	}

	/// <summary>
	/// File publisher and file size can be read by any caller but written only from this assembly or from
	/// derived types.
	/// </summary>
	protected internal void FilePublisher( string value )
	{
		this.filePublisher = value;
	}

	public ulong FileSize()
	{
		return this.fileSize;
	}

	protected internal void FileSize( ulong value )
	{
		this.fileSize = value;
	}

	internal int SmartScreenResult()
	{
		return this.smartScreenResult;
	}

	internal void SmartScreenResult( int value )
	{
		this.smartScreenResult = value;
	}

	internal double Algorithm1Probability()
	{
		return this.algorithm1Probability;
	}

	internal void Algorithm1Probability( double value )
	{
		this.algorithm1Probability = value;
	}

	internal double Algorithm2Probability()
	{
		return this.algorithm2Probability;
	}

	internal void Algorithm2Probability( double value )
	{
		this.algorithm2Probability = value;
	}

	internal double Algorithm3Probability()
	{
		return this.algorithm3Probability;
	}

	internal void Algorithm3Probability( double value )
	{
		this.algorithm3Probability = value;
	}

	internal double VoodooAiComposite()
	{
		return this.voodooAiComposite;
	}

	internal void VoodooAiComposite( double value )
	{
		this.voodooAiComposite = value;
	}

	internal string User()
	{
		return this.user;
	}

	private void User( string value )
	{
		this.user = value;
	}

	internal int UserManuallyAllowed()
	{
		return this.userManuallyAllowed;
	}

	internal void UserManuallyAllowed( int value )
	{
		this.userManuallyAllowed = value;
	}

	internal int UserFalsePositive()
	{
		return this.userFalsePositive;
	}

	internal void UserFalsePositive( int value )
	{
		this.userFalsePositive = value;
	}

	internal int MachineID()
	{
		return this.machineId;
	}

	internal void MachineID( int value )
	{
		this.machineId = value;
	}

	internal int ManualVerdict()
	{
		return this.manualVerdict;
	}

	/// <summary>
	/// ManualVerdict and MalwareAnalyst can be changed after construction, but ManualVerdictDate
	/// cannot. Updating the verdict therefore keeps the date that was given to the constructor.
	/// </summary>
	internal void ManualVerdict( int value )
	{
		this.manualVerdict = value;
	}

	internal DateTime ManualVerdictDate()
	{
		return this.manualVerdictDate;
	}

	private void ManualVerdictDate( DateTime value )
	{
		this.manualVerdictDate = value;
	}

	internal string MalwareAnalyst()
	{
		return this.malwareAnalyst;
	}

	internal void MalwareAnalyst( string value )
	{
		this.malwareAnalyst = value;
	}

	/// <summary>
	/// Forwards to the virtual overload with disposing set to true, so overrides in derived types
	/// run when Dispose is called.
	/// </summary>
	public void Dispose()
	{
		this.Dispose( true );
	}

	/// <summary>
	/// The first call sets the disposed flag and later calls find it already set, so repeated
	/// Dispose calls have no further effect. No resources are released here.
	/// </summary>
	protected virtual void Dispose( bool disposing )
	{
		if ( !this.disposed )
		{
			this.disposed = true;
		}
	}

}
