/*
 * An abstract base, marshalled by reference across application domains, whose subclasses supply
 * ExtractType.
 */
using System;

namespace DbCapRemote
{
    public abstract class TemplateDef : MarshalByRefObject
    {
        public abstract int ExtractType { get; set; }
    }
}
