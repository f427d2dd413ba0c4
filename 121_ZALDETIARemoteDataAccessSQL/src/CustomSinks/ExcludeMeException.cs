/*
 * Exception carrying an ExcludeMePermanently flag, which is set only through the bool constructor;
 * the parameterless constructor leaves it false.
 */
using System;

namespace ZALDETIA.RemoteDataAccessSQL.CustomSinks
{
    public class ExcludeMeException : Exception
    {
        private bool excludeMePermanently;

        public ExcludeMeException()
            : base()
        {
        }

        public ExcludeMeException(bool excludeMePermanently)
        {
            this.excludeMePermanently = excludeMePermanently;
        }

        public bool ExcludeMePermanently { get { return excludeMePermanently; } }
    }
}
