/*
 * The result of a paged query: Models holds the rows of one page and Total a separate summary
 * object.
 */
using System.Collections.Generic;

namespace Pin.Repository
{
    /// <summary>
    /// 分页结果：当前页集合与统计
    /// </summary>
    public class PageModel<M, T> where M : new() where T : new()
    {
        public List<M> Models { get; set; }

        public T Total { get; set; }
    }
}
