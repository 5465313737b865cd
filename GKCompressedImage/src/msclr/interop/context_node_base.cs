namespace msclr.interop
{
	// Base of the marshalling nodes that own a native copy of a managed value until disposed.
	internal class context_node_base
	{
	}
}
