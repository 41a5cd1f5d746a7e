using System;
using System.Runtime.Serialization;

/// <summary>
/// Each value has two methods with the same name: the one without arguments reads it and the one
/// with an argument writes it.
/// </summary>
[DataContract]
internal class FileRecord : IDisposable
{
	private DateTime startTime;
	private int sequence;
	private int channelId;
	private int priority;
	private string sourceName;
	private string targetName;
	private string label;
	private string notes;
	private ulong byteCount;
	private int errorCount;
	private double minValue;
	private double maxValue;
	private double average;
	private double deviation;
	private string unit;
	private int width;
	private int height;
	private int depth;
	private int level;
	private DateTime endTime;
	private string comment;
	private bool disposed;

	/// <summary>
	/// A null text argument is stored as an empty string, so after construction none of the six
	/// text fields is null. Numbers and times are stored as given.
	/// </summary>
	internal FileRecord( DateTime startTime, int sequence, int channelId, int priority, string sourceName, string targetName, string label, string notes, ulong byteCount, int errorCount, double minValue, double maxValue, double average, double deviation, string unit, int width, int height, int depth, int level, DateTime endTime, string comment )
	{
		this.StartTime( startTime );
		this.Sequence( sequence );
		this.ChannelId( channelId );
		this.Priority( priority );
		if ( sourceName != null )
		{
			this.SourceName( sourceName );
		}
		else
		{
			this.SourceName( string.Empty );
		}
		if ( targetName != null )
		{
			this.TargetName( targetName );
		}
		else
		{
			this.TargetName( string.Empty );
		}
		if ( label != null )
		{
			this.Label( label );
		}
		else
		{
			this.Label( string.Empty );
		}
		if ( notes != null )
		{
			this.Notes( notes );
		}
		else
		{
			this.Notes( string.Empty );
		}
		this.ByteCount( byteCount );
		this.ErrorCount( errorCount );
		this.MinValue( minValue );
		this.MaxValue( maxValue );
		this.Average( average );
		this.Deviation( deviation );
		if ( unit != null )
		{
			this.Unit( unit );
		}
		else
		{
			this.Unit( string.Empty );
		}
		this.Width( width );
		this.Height( height );
		this.Depth( depth );
		this.Level( level );
		this.EndTime( endTime );
		if ( comment != null )
		{
			this.Comment( comment );
		}
		else
		{
			this.Comment( string.Empty );
		}
	}

	internal DateTime StartTime()
	{
		return this.startTime;
	}

	/// <summary>
	/// Start time, end time and unit have private setters, so they cannot change once the
	/// constructor has run.
	/// </summary>
	private void StartTime( DateTime value )
	{
		this.startTime = value;
	}

	internal int Sequence()
	{
		return this.sequence;
	}

	internal void Sequence( int value )
	{
		this.sequence = value;
	}

	internal int ChannelId()
	{
		return this.channelId;
	}

	internal void ChannelId( int value )
	{
		this.channelId = value;
	}

	internal int Priority()
	{
		return this.priority;
	}

	internal void Priority( int value )
	{
		this.priority = value;
	}

	internal string SourceName()
	{
		return this.sourceName;
	}

	/// <summary>
	/// This and the other setters store the value unchanged, so a later call can put null into a
	/// field the constructor had made non-null.
	/// </summary>
	internal void SourceName( string value )
	{
		this.sourceName = value;
	}

	internal string TargetName()
	{
		return this.targetName;
	}

	internal void TargetName( string value )
	{
		this.targetName = value;
	}

	internal string Label()
	{
		return this.label;
	}

	internal void Label( string value )
	{
		this.label = value;
	}

	public string Notes()
	{
		return this.notes;
	}

	/// <summary>
	/// Notes and byte count can be read by any caller but written only from this assembly or from
	/// derived types.
	/// </summary>
	protected internal void Notes( string value )
	{
		this.notes = value;
	}

	public ulong ByteCount()
	{
		return this.byteCount;
	}

	protected internal void ByteCount( ulong value )
	{
		this.byteCount = value;
	}

	internal int ErrorCount()
	{
		return this.errorCount;
	}

	internal void ErrorCount( int value )
	{
		this.errorCount = value;
	}

	internal double MinValue()
	{
		return this.minValue;
	}

	internal void MinValue( double value )
	{
		this.minValue = value;
	}

	internal double MaxValue()
	{
		return this.maxValue;
	}

	internal void MaxValue( double value )
	{
		this.maxValue = value;
	}

	internal double Average()
	{
		return this.average;
	}

	internal void Average( double value )
	{
		this.average = value;
	}

	internal double Deviation()
	{
		return this.deviation;
	}

	internal void Deviation( double value )
	{
		this.deviation = value;
	}

	internal string Unit()
	{
		return this.unit;
	}

	private void Unit( string value )
	{
		this.unit = value;
	}

	internal int Width()
	{
		return this.width;
	}

	internal void Width( int value )
	{
		this.width = value;
	}

	internal int Height()
	{
		return this.height;
	}

	internal void Height( int value )
	{
		this.height = value;
	}

	internal int Depth()
	{
		return this.depth;
	}

	internal void Depth( int value )
	{
		this.depth = value;
	}

	internal int Level()
	{
		return this.level;
	}

	internal void Level( int value )
	{
		this.level = value;
	}

	internal DateTime EndTime()
	{
		return this.endTime;
	}

	private void EndTime( DateTime value )
	{
		this.endTime = value;
	}

	internal string Comment()
	{
		return this.comment;
	}

	internal void Comment( string value )
	{
		this.comment = value;
	}

	public void Dispose()
	{
		this.Dispose2( true );
	}

	/// <summary>
	/// Only the first call flips the flag and later calls do nothing. No other state is released
	/// here.
	/// </summary>
	protected virtual void Dispose2( bool disposing )
	{
		if ( !this.disposed )
		{
			this.disposed = true;
		}
	}

}
