/*
 * Plain settable holder for a provisioner's id, consumer key and secret, metadata, context and
 * state; it carries no JSON name mappings.
 */
using System;

namespace TELSARA.Computing.Models
{
    public class Provisioner : IProvisioner
    {
        public String Id { get; set; }

        public String ConsumerKey { get; set; }

        public String ConsumerSecret { get; set; }

        public Object Metadata { get; set; }

        public Object Context { get; set; }

        public String State { get; set; }
    }
}
