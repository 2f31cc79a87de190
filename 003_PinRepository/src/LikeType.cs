namespace Pin.Repository
{
    /// <summary>
    /// Which part of a value a LIKE pattern matches.
    /// </summary>
    public enum LikeType
    {
        /// <summary>
        /// 前部分匹配
        /// </summary>
        StartWith = 0,
        /// <summary>
        /// 后部分匹配
        /// </summary>
        EndWith = 1,
        /// <summary>
        /// 完全匹配
        /// </summary>
        Contain = 2
    }
}
