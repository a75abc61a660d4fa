using Inventor;

namespace SEholeTxt
{
    /// <summary>
    /// Overwrite shares Write's value, so both mean the same mode.
    /// </summary>
    enum WriteMode { Write, Append, Overwrite = Write }
    /// <summary>
    /// Starts at 1, so an unset ThreadType matches no member.
    /// </summary>
    enum ThreadType { Standard_Thread = 1, Straight_Pipe, Tapered_Thread };
    enum UnitSystem { Imperial, Metric };

    enum HoleType { Simple, CounterBore, CounterSink };

}
