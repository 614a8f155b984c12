// Stand-in for the data framework's mapping attributes: an entity's table, and each property's
// column, primary key and auto-increment marks, read by NDEntityCtl and BaseEntity.
using System;

namespace Solverio
{
    [AttributeUsage(AttributeTargets.Class)]
    public class TableNameAttribute : Attribute
    {
        public TableNameAttribute(string name) { Name = name; }
        public string Name { get; private set; }
    }

    [AttributeUsage(AttributeTargets.Property)]
    public class ColumnNameAttribute : Attribute
    {
        public ColumnNameAttribute(string name) { Name = name; }
        public string Name { get; private set; }
    }

    [AttributeUsage(AttributeTargets.Property)]
    public class ColumnPrimaryKeyAttribute : Attribute
    {
        public ColumnPrimaryKeyAttribute(bool value) { Value = value; }
        public bool Value { get; private set; }
    }

    [AttributeUsage(AttributeTargets.Property)]
    public class ColumnAutoIncrementAttribute : Attribute
    {
        public ColumnAutoIncrementAttribute(bool value) { Value = value; }
        public bool Value { get; private set; }
    }
}
