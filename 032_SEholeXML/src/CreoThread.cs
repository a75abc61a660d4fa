namespace SEholeXML
{
    /// <summary>
    /// One diameter of an exported thread, kept to find threads of the same family with the same
    /// major or minor diameter under another name.
    /// </summary>
    class CreoThread
    {
        public double diameter;
        public string threadFamily;
        public string threadname;
    }
}
