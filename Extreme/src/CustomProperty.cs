/*
 * Presents one statistics variable as a property of an observation, so component-model consumers
 * can read and write an observation's value by the variable's name. The reported property type
 * follows the variable's kind: double for numerical, DateTime for date/time variables, and object
 * for every other kind.
 */
namespace Extreme;

using System;
using System.ComponentModel;
using Extreme.Statistics;

class CustomProperty: PropertyDescriptor
{
    Variable variable;

    internal CustomProperty(Variable variable)
        : base(variable.Name, null) {
        this.variable = variable;
    }

    public override Type ComponentType {
        get {
            return typeof(Observation);
        }
    }

    public override bool IsReadOnly {
        get {
            return false;
        }
    }

    public override Type PropertyType {
        get {
            if (variable is NumericalVariable)
                return typeof(Double);
            else if (variable is DateTimeVariable)
                return typeof(DateTime);
            else
                return typeof(Object);
        }
    }

    /// <summary>
    /// Writes through the observation's name indexer, then raises the value-changed notification so
    /// handlers attached to this descriptor see the edit.
    /// </summary>
    public override void SetValue(object component, object value) {
        Observation o = (Observation)component;
        o[variable.Name] = value;
        OnValueChanged(component, EventArgs.Empty);
    }

    public override object GetValue(object component) {
        return ((Observation)component)[variable.Name];
    }

    public override void ResetValue(object component) {
    }

    /// <summary>
    /// ResetValue does nothing, so reset is reported as unavailable.
    /// </summary>
    public override bool CanResetValue(object component) {
        return false;
    }

    public override bool IsBrowsable {
        get {
            return true;
        }
    }

    public override bool ShouldSerializeValue(object component) {
        return false;
    }
}
